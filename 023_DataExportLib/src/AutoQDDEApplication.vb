' Matches quantity results against configured bill-item rules and exports the matches either as
' SQL rows or as .xls rows. Both public entry points load rules, default bill items and quantity
' results through AutoQDDEDataPreparation, then pass them to ApplyByMode. ApplyByMode turns each
' result's remark into a property dictionary, tests it against every rule of its cid, groups
' accepted results by rule id and collects the rest as unmatched. It then calls SaveData for the
' database, or SaveDataByExcel, which drives CreateGJRows, CreateCells and
' GetDynamicCharacteristics. The Excel path shares m_workbook, m_sheet and cellStyle, so the
' constructor must run first, and the qddeId and resultId counters are passed ByRef through every
' stage.
Imports NPOI.HSSF.UserModel
Imports NPOI.HSSF.Util
Imports NPOI.SS.UserModel
''' <summary>
''' Matches each quantity result against the configured rules, then writes the matched bill items
''' with their quantities to the database or to .xls sheets, and hands the unmatched results back to
''' the caller.
''' </summary>
Public Class AutoQDDEApplication

    ''' <summary>
    ''' Current output sheet. It is replaced by a new sheet when a row overflow occurs during an
    ''' Excel export.
    ''' </summary>
    Public m_sheet As HSSFSheet
    ''' <summary>
    ''' Workbook that is passed ByRef down to CreateCells, which adds overflow sheets to it. The
    ''' constructor also creates cellStyle in this workbook, so the shared style belongs to it.
    ''' </summary>
    Public m_workbook As HSSFWorkbook
    Public m_fileName As String
    ''' <summary>
    ''' Applied to every data cell that CreateCells writes. Header cells use their own styles, built
    ''' in ExcelTJHead and ExcelGJHead.
    ''' </summary>
    Public cellStyle As ICellStyle
    ''' <summary>
    ''' Extra result rows with no bill item. For TJ exports they are written after the matched rows,
    ''' and each item must be a DataResluts.
    ''' </summary>
    Public sgResult As New Microsoft.VisualBasic.Collection

    ''' <summary>
    ''' CreateGJRows writes data from row 1 of the given sheet, so any header in row 0 must already
    ''' be there. ExcelTJHead and ExcelGJHead are public and can write it.
    ''' </summary>
    Sub New(ByVal sheet As HSSFSheet, ByVal workbook As HSSFWorkbook, ByVal fileName As String)
        MyBase.New()
        m_sheet = sheet
        m_workbook = workbook
        m_fileName = fileName
        ' A single style is created here and shared by every data cell, because an .xls workbook
        ' can hold only a limited number of cell styles.
        cellStyle = workbook.CreateCellStyle
        cellStyle.Alignment = HorizontalAlignment.Center
        cellStyle.VerticalAlignment = VerticalAlignment.Center
        cellStyle.BorderTop = BorderStyle.Thin
        cellStyle.BorderLeft = BorderStyle.Thin
        cellStyle.BorderRight = BorderStyle.Thin
        cellStyle.BorderBottom = BorderStyle.Thin
    End Sub

    '按照规则进行清单定额的覆盖
    Public Function ApplyQDDEByZdyResult(ByRef dicUnmatchedQD As Dictionary(Of Integer, List(Of DataResluts)), ByRef dicUnmatchedDE As Dictionary(Of Integer, List(Of DataResluts))) As Boolean

        ' The function runs two SQL-storage passes over one set of rules and bill items: component
        ' results in MatchMode_TJ, then catalog results in MatchMode_CATALOG. It returns False
        ' only when rules or default bill items are missing. In ApplyByMode the outer key of this
        ' dictionary is looked up with the outer key of the quantity results, and each inner
        ' RuleData supplies the id used to find bill items in dicQDDEResult.
        Dim dicQDDERule As Dictionary(Of Integer, Dictionary(Of Integer, RuleData)) '获取匹配的规则。key为自动清单定额规则的ID，Value为规则数据，一条规则对应里一个字典，关联多个条件
        ' ApplyByMode reads this dictionary first by rule id and then by item number. SaveData
        ' writes only entries whose prop equals the current pass's mode, so one load serves both
        ' passes.
        Dim dicQDDEResult As Dictionary(Of Integer, Dictionary(Of String, List(Of AutoQDDEData))) '获取自动清单定额结果。key为实例工程ID，value为结果字典，其中key为工程量项目编号，值为清单定额结果

        '预处理数据
        Dim apData As New AutoQDDEDataPreparation
        ' All three sources are loaded before the temporary tables are cleared below.
        dicQDDERule = apData.GetMatchRule()
        dicQDDEResult = apData.GetDefaultQDDE() '获取自动清单定额结果。key为实例工程ID，value为结果字典，其中key为工程量项目编号，值为清单定额结果
        Dim dicCalcuResult As Dictionary(Of Integer, Dictionary(Of String, List(Of DataResluts))) = apData.GetCalculationResult(True) '工程量结果
        '计算部分：
        '来自三大构件的工程量项目：
        '    1、请空三大构件的工程量表结果表
        '    2、获取构件的工程量结果进行匹配
        '从设计目录中选择计算的工程量项目：
        '    1、请空设计目录中的工程量表
        '    2、直接计算设计目录中每一条工程量项目
        Dim sql As String = ""
        ' Both temporary tables are cleared before the empty-input check. A call that returns
        ' False still leaves them emptied. Rows with Ps_ID up to 100 are kept.
        sql = "DELETE * FROM Drawobj_statistics_temp where Ps_ID>100"
        ' The return value of ExecSQLPara is not checked, so a failed delete does not stop the
        ' passes that insert into these tables.
        Call g_db.ExecSQLPara(sql, True, "", CommandType.Text)

        '删除临时表中的工程量数据
        sql = "DELETE * FROM drawdesign_catalog_result_temp"
        ' This table is emptied completely, and SaveData then refills it with
        ' drawdesign_catalog_resultid values numbered from 1.
        Call g_db.ExecSQLPara(sql, True, "", CommandType.Text)

        ' dicCalcuResult is not checked here. An empty result set makes ApplyByMode return early,
        ' so the function still returns True with Nothing as that pass's unmatched output.
        If dicQDDERule Is Nothing OrElse dicQDDERule.Count = 0 OrElse dicQDDEResult Is Nothing OrElse dicQDDEResult.Count = 0 Then Return False

        '获取三大构件工程量
        '获取工程量结果。key为实例工程ID，value为结果字典，其中key为工程量项目编号，值为工程量结果
        Dim mode As String = MatchMode.MatchMode_TJ
        Dim qddeId As Integer = 1 '记录自动清单定额ID
        ' qddeId and resultId are passed ByRef through both passes. Catalog rows continue the
        ' numbering of the component rows, so if the first pass writes ids 1 to 5, the second
        ' starts at 6.
        Dim resultId As Integer = 1 '记录工程量ID
        ' Stays Nothing if ApplyByMode returns early on empty input. Otherwise it receives a
        ' dictionary with one list for each cid that had results.
        Dim unMatchedTJ As Dictionary(Of Integer, List(Of DataResluts)) = Nothing
        ' Storage is StorageBySQL, so matched rows go through SaveData. calcType reaches only the
        ' Excel path, so with SQL storage it has no effect.
        Call ApplyByMode(mode, CalculationType.TJ, dicQDDERule, dicCalcuResult, dicQDDEResult, DataStorageType.StorageBySQL, qddeId, resultId, unMatchedTJ)

        '获取设计目录工程量
        mode = MatchMode.MatchMode_CATALOG
        ' The second pass reads GetCalculationResult(False) and tags saved rows with
        ' MatchMode_CATALOG. SaveData only writes bill items whose prop equals that mode.
        dicCalcuResult = apData.GetCalculationResult(False) '获取工程量结果。key为实例工程ID，value为结果字典，其中key为工程量项目编号，值为工程量结果
        Dim unMatchedFB As Dictionary(Of Integer, List(Of DataResluts)) = Nothing
        ' The same rule and bill-item dictionaries are reused. Only the results and the mode
        ' change, and the counters continue from where the first pass stopped.
        Call ApplyByMode(mode, CalculationType.TJ, dicQDDERule, dicCalcuResult, dicQDDEResult, DataStorageType.StorageBySQL, qddeId, resultId, unMatchedFB)

        dicUnmatchedQD = unMatchedTJ
        ' The unmatched results of the catalog pass are returned through dicUnmatchedDE.
        dicUnmatchedDE = unMatchedFB
        ' True is returned even if neither pass saved anything, for example when no result met any
        ' rule.
        Return True
    End Function

    ''' <summary>
    ''' Matches one set of quantity results and stores the matches. For each cid, every result
    ''' becomes a property dictionary, each of the cid's rules is tested in turn, and an accepted
    ''' result is filed under the rule id together with the bill items for its item number. Results
    ''' that no rule accepts go into dicUnmatchedResult. Storage happens once at the end, so nothing
    ''' is written until every cid has been examined.
    ''' </summary>
    Private Sub ApplyByMode(ByVal mode As String, ByVal calcType As CalculationType, ByVal dicRuleData As Dictionary(Of Integer, Dictionary(Of Integer, RuleData)),
                            ByVal dicQDCalculationResult As Dictionary(Of Integer, Dictionary(Of String, List(Of DataResluts))),
                            ByVal dicQDDEResult As Dictionary(Of Integer, Dictionary(Of String, List(Of AutoQDDEData))), ByVal dataStorageType As DataStorageType,
                            ByRef qddeId As Integer, ByRef resultId As Integer, ByRef dicUnmatchedResult As Dictionary(Of Integer, List(Of DataResluts))) '未匹配的结果
        ' Returning here leaves the ByRef dicUnmatchedResult unassigned, so the caller receives
        ' whatever it passed in, which is Nothing for both public entry points.
        If dicRuleData Is Nothing OrElse dicRuleData.Count = 0 OrElse dicQDCalculationResult Is Nothing OrElse dicQDCalculationResult.Count = 0 OrElse dicQDDEResult Is Nothing OrElse dicQDDEResult.Count = 0 Then Return
        '取工程量表中的数据
        '对工程量中这些数据进行遍历
        '先循环遍历工程量的构件ID，构件ID和QDDE中的工程实例ID相等
        '对工程量表项目编号进行遍历，判断里面所有项目编号所有规则中的是否都满足
        '定义变量
        Dim dicInstanceQDDE As New Dictionary(Of Integer, Dictionary(Of String, List(Of AutoQDDEData))) '保存每个实例工程的所有自动清单定额的数据。key为实例工程ID，value为所有的清单定额数据，key为工程量项目编号，值为一条规则对应的AutoQDDEData
        ' Used as a cursor. It points at the inner dictionary of dicInstanceQDDE for the rule
        ' being filed, which is created on first use.
        Dim dicQDDEData As Dictionary(Of String, List(Of AutoQDDEData)) = Nothing '保存实例工程的一条自动清单定额数据。key为工程量项目编号，值为规则对应的清单定额数据集合
        ' Keyed by rule id. Each list holds the results accepted by that rule in the order they
        ' were met, and this is what SaveData and CreateGJRows walk.
        Dim dicCalcResult As New Dictionary(Of Integer, List(Of DataResluts))
        Dim listResult As List(Of DataResluts) = Nothing '保存一个工程下的所有构件筛选得到的工程量数据集合
        ' Reset for each result. It is set once any rule that has an entry in dicQDDEResult
        ' accepts the result. A rule that passes without such an entry leaves it False.
        Dim matched As Boolean '计算的工程量结果是否匹配了清单定额

        '记录未匹配到的工程量结果
        dicUnmatchedResult = New Dictionary(Of Integer, List(Of DataResluts)) '保存未匹配到清单定额的结果。key为cid，value为未匹配的工程量结果列表
        ' Every cid gets an unmatched list, even if empty, so the caller can look up any cid that
        ' had results.
        Dim lstUnmatchResult As List(Of DataResluts) = Nothing '保存未匹配到清单定额的结果
        ' Only cids present in the quantity results are visited, so rules keyed by other cids are
        ' ignored.
        For Each cid In dicQDCalculationResult.Keys
            '判断该构件是否存在
            If dicUnmatchedResult.ContainsKey(cid) Then
                lstUnmatchResult = dicUnmatchedResult(cid)
            Else
                lstUnmatchResult = New List(Of DataResluts)
                dicUnmatchedResult.Add(cid, lstUnmatchResult)
            End If

            ' A cid with rules goes through full matching. A cid without rules takes the Else
            ' branch.
            If dicRuleData.ContainsKey(cid) Then
                Dim dicIdRule As Dictionary(Of Integer, RuleData) = dicRuleData(cid) '保存ID相同、但是rule属性不同的规则集合
                Dim dicCalcRst As Dictionary(Of String, List(Of DataResluts)) = dicQDCalculationResult(cid)
                ' key is the item number. It selects bill items from dicQDDEResult further down,
                ' while SaveData looks them up again by each result's own countitem.
                For Each key As String In dicCalcRst.Keys '遍历每一个工程量项目
                    Dim lstCalcRst As List(Of DataResluts) = dicCalcRst(key)
                    If lstCalcRst Is Nothing Then Continue For
                    For Each drs In lstCalcRst '遍历该项目的所有结果
                        matched = False

                        '取各个台阶中的所有公有属性和取其他属性
                        Dim publicProp As String = drs.remark
                        ' Built fresh for each result and shared by every rule tried on it. Values
                        ' are compared as strings, except where a condition converts them to
                        ' numbers.
                        Dim dicProp As New Dictionary(Of String, String) '存放用于匹配该台阶的属性
                        ' These two keys are added before the remark pairs, and later duplicates
                        ' are ignored. A remark entry with the same name therefore cannot override
                        ' the floor number or Gj_name.
                        If Not dicProp.ContainsKey("standard_floor_count") Then dicProp.Add("standard_floor_count", drs.floorfrom)
                        If Not dicProp.ContainsKey("Gj_name") Then dicProp.Add("Gj_name", drs.Gj_name)
                        ' Without a remark only the floor number and Gj_name are available, so any
                        ' condition on another property makes the rule fail.
                        If Not String.IsNullOrWhiteSpace(publicProp) Then
                            ' remark holds entries separated by "∑", each "name∈value" or
                            ' "name|value". Only the first occurrence of a name is kept.
                            Dim pubs() As String = publicProp.Split("∑"c)
                            For Each pub In pubs
                                If String.IsNullOrWhiteSpace(pub) Then Continue For
                                If pub.IndexOf("∈") >= 0 Then
                                    ' Only the first "∈" splits. "dia∈20" gives name "dia" and
                                    ' value "20", and "a∈b∈c" gives name "a" and value "b∈c".
                                    Dim name As String = pub.Substring(0, pub.IndexOf("∈"))
                                    Dim value As String = pub.Substring(pub.IndexOf("∈") + 1)
                                    If Not dicProp.ContainsKey(name) Then
                                        dicProp.Add(name, value)
                                    End If
                                Else
                                    ' An entry must contain "∈" or "|". If it contains neither,
                                    ' IndexOf returns -1 and Substring throws.
                                    Dim name As String = pub.Substring(0, pub.IndexOf("|"))
                                    Dim value As String = pub.Substring(pub.IndexOf("|") + 1)
                                    If Not dicProp.ContainsKey(name) Then
                                        dicProp.Add(name, value)
                                    End If
                                End If

                            Next
                        End If


                        ' The two fixed keys added above make the count at least 2, so this branch
                        ' is always entered.
                        If dicProp.Count > 0 Then '用于匹配的属性集合大于0
                            '遍历结果相同的所有规则
                            For Each r In dicIdRule.Values
                                ' applyProperty is cleared for every rule tried. After the loop it
                                ' therefore holds whatever the last rule in dicIdRule recorded.
                                drs.applyProperty = ""
                                ' A rule is a list of conditions joined by "∑", and all of them
                                ' must hold. The first failing condition ends the check through
                                ' Exit For.
                                Dim arrRule() As String = r.ruleValue.Split("∑"c)
                                ' Starts True, so a rule whose conditions are all skipped or
                                ' unconstrained accepts the result.
                                Dim flg1 As Boolean = True
                                Dim dicValues As New Dictionary(Of String, RuleValue)
                                ' Split never returns Nothing. An empty ruleValue yields one empty
                                ' condition, which the length check skips, so such a rule matches
                                ' every result.
                                If arrRule IsNot Nothing AndAlso arrRule.Length > 0 Then
                                    ' Created fresh for each rule, so properties left
                                    ' unconstrained by one rule do not carry over to the next.
                                    Dim lstAlreadyMatched As New List(Of String) '不定义规则的属性保存在这个集合中，之后用于记录匹配所用的属性
                                    For Each rule In arrRule
                                        ' Each condition must be "property∈field∈value". A
                                        ' condition that does not split into exactly three parts
                                        ' is skipped and does not count against the rule.
                                        Dim items() As String = rule.Split("∈"c)
                                        If items.Length <> 3 Then Continue For
                                        Dim prop As String = items(0) '获取规则属性名称
                                        Dim field As String = items(1) '获取规则域（操作类型）
                                        Dim fv As String = items(2) '获取规则数值
                                        If fv IsNot Nothing Then
                                            ' A stored "∪" becomes the "|" AND separator here, so
                                            ' a rule value written as "A∪B" requires both A and B.
                                            fv = fv.Replace("∪", "|")
                                        End If
                                        ' MatchValue_NoMatchal leaves the property unconstrained
                                        ' and only records its name, so the property can later be
                                        ' copied into applyProperty. A second NoMatchal condition
                                        ' for the same property falls through to the Else branch
                                        ' and is evaluated as an ordinary condition.
                                        If fv = MatchValue.MatchValue_NoMatchal AndAlso Not lstAlreadyMatched.Contains(prop) Then
                                            '不定义任何规则
                                            lstAlreadyMatched.Add(prop)
                                        Else
                                            ' A condition on a property the result does not carry
                                            ' makes the whole rule fail, and the remaining
                                            ' conditions are not checked.
                                            If Not dicProp.ContainsKey(prop) Then
                                                flg1 = False
                                                Exit For
                                            End If
                                            ' The key was checked just above, so this lookup
                                            ' cannot fail. For standard_floor_count the value is
                                            ' drs.floorfrom.
                                            Dim curValue As String = dicProp(prop)
                                            ' For the floor property the field part of the
                                            ' condition is ignored. Only fv selects the test:
                                            ' first the keywords, then a single number, then a
                                            ' list or range.
                                            If prop = "standard_floor_count" Then
                                                ' The all-floors keyword accepts any floor value,
                                                ' including a non-numeric one.
                                                If fv = MatchValue.MatchValue_AllLayer Then
                                                    '不限楼层
                                                ElseIf fv = MatchValue.MatchValue_OneLayer Then
                                                    ' The one-layer keyword accepts only a floorfrom
                                                    ' that converts to the number 1.
                                                    If Not IsNumeric(curValue) OrElse CDbl(curValue) <> 1 Then
                                                        flg1 = False
                                                        Exit For
                                                    End If
                                                ElseIf fv = MatchValue.MatchValue_NoneTop Then
                                                    '非顶层
                                                    If IsDBNull(curValue) Then
                                                        flg1 = False
                                                        Exit For
                                                    Else
                                                        ' The non-top keyword rejects any floor value that
                                                        ' contains "标准层".
                                                        If curValue.Contains("标准层") Then
                                                            flg1 = False
                                                            Exit For
                                                        End If
                                                    End If
                                                ElseIf fv = MatchValue.MatchValue_NoneBelow Then
                                                    '非地下
                                                    If IsDBNull(curValue) OrElse Not IsNumeric(curValue) Then
                                                        flg1 = False
                                                        Exit For
                                                    Else
                                                        ' The non-below keyword accepts floor 0 and above:
                                                        ' -1 fails, while 0 and 2 pass. CInt rounds first,
                                                        ' so a value such as -0.4 converts to 0 and passes.
                                                        If CInt(curValue) < 0 Then
                                                            flg1 = False
                                                            Exit For
                                                        End If
                                                    End If
                                                ElseIf fv = MatchValue.MatchValue_NoneGround Then
                                                    '非地上
                                                    If IsDBNull(curValue) OrElse Not IsNumeric(curValue) Then
                                                        flg1 = False
                                                        Exit For
                                                    Else
                                                        ' The non-ground keyword is the mirror test: 1 and
                                                        ' above fail, while 0 and -2 pass.
                                                        If CInt(curValue) > 0 Then
                                                            flg1 = False
                                                            Exit For
                                                        End If
                                                    End If
                                                ElseIf IsDBNull(fv) Then
                                                    '工程量数据没有值的话，不能匹配上
                                                    flg1 = False
                                                    Exit For
                                                Else
                                                    ' A single numeric floor rule needs an exact integer
                                                    ' match. A rule of 3 accepts only a floorfrom of 3.
                                                    If IsNumeric(fv) Then
                                                        ' CInt rounds both sides before comparing, so a rule
                                                        ' of 3 also accepts a floorfrom of 3.4. A
                                                        ' non-numeric floorfrom throws here.
                                                        If CInt(curValue) <> CInt(fv) Then
                                                            flg1 = False
                                                            Exit For
                                                        End If
                                                    ElseIf fv.Contains("/") OrElse fv.Contains("~") Then
                                                        Dim flg2 = True
                                                        ' Floor lists combine single floors and inclusive
                                                        ' ranges with "/". For example "1/3~5" accepts
                                                        ' floors 1, 3, 4 and 5 and rejects 2. flg2 stays
                                                        ' True until some item hits.
                                                        Dim arrFvs() As String = fv.Split("/"c)
                                                        For Each t2 In arrFvs
                                                            If Not IsDBNull(t2) AndAlso IsNumeric(t2) Then
                                                                ' A single list item matches by integer equality, as
                                                                ' in the one-value case above.
                                                                If CInt(curValue) = CInt(t2) Then
                                                                    flg2 = False
                                                                    Exit For
                                                                End If
                                                            ElseIf t2.Contains("~") Then
                                                                Dim arrT2() = t2.Split("~"c)
                                                                ' Only the first two parts of the split are read, so
                                                                ' "3~5~7" is treated as 3 to 5, and "3~" makes CInt
                                                                ' throw on the empty upper bound. A range written
                                                                ' high to low, such as "5~3", runs no iterations and
                                                                ' accepts no floor.
                                                                Dim t2MinValue As Integer = CInt(arrT2(0))
                                                                Dim t2MaxValue As Integer = CInt(arrT2(1))
                                                                ' Range bounds are read with CInt, so both ends must
                                                                ' be integers. A non-numeric floor value in curValue
                                                                ' throws here.
                                                                For t2i = t2MinValue To t2MaxValue
                                                                    If CInt(curValue) = t2i Then
                                                                        flg2 = False
                                                                        Exit For
                                                                    End If
                                                                Next
                                                                If flg2 = False Then Exit For
                                                            End If
                                                        Next
                                                        ' flg2 still True means that no listed floor or
                                                        ' range held the value, so the whole rule fails.
                                                        If flg2 = True Then
                                                            flg1 = False
                                                            Exit For
                                                        End If
                                                    Else
                                                        ' A floor rule value that is neither a known
                                                        ' keyword, a number, nor a list or range rejects the
                                                        ' result.
                                                        flg1 = False
                                                        Exit For
                                                    End If
                                                End If
                                            Else
                                                '判断field（域）
                                                Select Case field
                                                    ' A field value with no Case here leaves flg1
                                                    ' unchanged, so that condition counts as met.
                                                    Case MatchField.MatchField_In
                                                        ' In, NotIn and NotEqual all reject an empty
                                                        ' property value before looking at the rule value.
                                                        If curValue = "" Then
                                                            flg1 = False
                                                            Exit For
                                                        End If
                                                        ' A list value is evaluated strictly left to right
                                                        ' with no precedence: "/" joins with OR and "|"
                                                        ' joins with AND. For example "A/B|C" means (A or B)
                                                        ' and C, so "AC" passes and "A" alone fails.
                                                        If fv.Contains("|") OrElse fv.Contains("/") Then
                                                            '并排列举
                                                            flg1 = False
                                                            '拆分fv,自己手动循环判断
                                                            Dim spStr As String = ""
                                                            ' sym holds the separator that came before the item
                                                            ' being collected. Empty means the first item, whose
                                                            ' result simply replaces flg1.
                                                            Dim sym As String = ""
                                                            ' Each "/" or "|" closes the item collected so far
                                                            ' and folds it into flg1 using the previous
                                                            ' separator. For "A/B|C" and the value "AC": A gives
                                                            ' True, B is ORed to give True, then C is ANDed to
                                                            ' give True.
                                                            For i = 0 To fv.Length - 1
                                                                Dim curStr As String = fv(i)
                                                                If curStr = "/" OrElse curStr = "|" Then
                                                                    If sym = "" Then
                                                                        ' An empty item, such as the one between the two
                                                                        ' slashes of "A//B", counts as contained, because
                                                                        ' every string contains the empty string.
                                                                        flg1 = curValue.Contains(spStr)
                                                                    ElseIf sym = "/" Then
                                                                        flg1 = flg1 OrElse curValue.Contains(spStr)
                                                                    ElseIf sym = "|" Then
                                                                        flg1 = flg1 AndAlso curValue.Contains(spStr)
                                                                    End If
                                                                    sym = curStr
                                                                    spStr = ""
                                                                Else
                                                                    spStr &= curStr
                                                                End If
                                                            Next
                                                            ' The last item has no closing separator, so it is
                                                            ' folded in after the loop using the separator that
                                                            ' preceded it.
                                                            If sym = "" Then
                                                                flg1 = curValue.Contains(spStr)
                                                            ElseIf sym = "/" Then
                                                                flg1 = flg1 OrElse curValue.Contains(spStr)
                                                            ElseIf sym = "|" Then
                                                                flg1 = flg1 AndAlso curValue.Contains(spStr)
                                                            End If
                                                            If flg1 = False Then
                                                                flg1 = False
                                                                Exit For
                                                            End If
                                                        Else
                                                            'curValue包含fv，就行
                                                            If Not curValue.Contains(fv) Then
                                                                flg1 = False
                                                                Exit For
                                                            End If
                                                        End If
                                                    ' NotIn uses substring containment. The rule "AB"
                                                    ' rejects the value "XABY".
                                                    Case MatchField.MatchField_NotIn
                                                        If curValue = "" Then
                                                            flg1 = False
                                                            Exit For
                                                        End If
                                                        ' The list form folds "not contained" tests in the
                                                        ' same way. "A|B" passes only when the value
                                                        ' contains neither A nor B. "A/B" passes when at
                                                        ' least one of them is absent, so "A" passes and
                                                        ' "AB" fails.
                                                        If fv.Contains("|") OrElse fv.Contains("/") Then
                                                            '并排列举
                                                            flg1 = False
                                                            '拆分fv,自己手动循环判断
                                                            Dim spStr As String = ""
                                                            Dim sym As String = ""
                                                            For i = 0 To fv.Length - 1
                                                                Dim curStr As String = fv(i)
                                                                If curStr = "/" OrElse curStr = "|" Then
                                                                    If sym = "" Then
                                                                        flg1 = Not curValue.Contains(spStr)
                                                                    ElseIf sym = "/" Then
                                                                        flg1 = flg1 OrElse Not curValue.Contains(spStr)
                                                                    ElseIf sym = "|" Then
                                                                        flg1 = flg1 AndAlso Not curValue.Contains(spStr)
                                                                    End If
                                                                    sym = curStr
                                                                    spStr = ""
                                                                Else
                                                                    spStr &= curStr
                                                                End If
                                                            Next
                                                            If sym = "" Then
                                                                flg1 = Not curValue.Contains(spStr)
                                                            ElseIf sym = "/" Then
                                                                flg1 = flg1 OrElse Not curValue.Contains(spStr)
                                                            ElseIf sym = "|" Then
                                                                flg1 = flg1 AndAlso Not curValue.Contains(spStr)
                                                            End If
                                                            If flg1 = False Then
                                                                flg1 = False
                                                                Exit For
                                                            End If
                                                        Else
                                                            'curValue包含fv，就不匹配
                                                            If curValue.Contains(fv) Then
                                                                flg1 = False
                                                                Exit For
                                                            End If
                                                        End If
                                                    Case MatchField.MatchField_Equal, MatchField.MatchField_EqualSign
                                                        ' Equal first tries the whole rule value. Only when
                                                        ' that differs is the value treated as a list, and a
                                                        ' single non-equal value fails.
                                                        If curValue = fv Then
                                                            '相等的话什么都不干
                                                        Else
                                                            ' For "A/B" and the value "B", the whole-value test
                                                            ' fails, then the list gives A False ORed with B
                                                            ' True, so the condition holds. "A|B" can hold only
                                                            ' if A and B are the same text.
                                                            If fv.Contains("|") OrElse fv.Contains("/") Then
                                                                '并排列举
                                                                flg1 = False
                                                                '拆分fv,自己手动循环判断
                                                                Dim spStr As String = ""
                                                                Dim sym As String = ""
                                                                For i = 0 To fv.Length - 1
                                                                    Dim curStr As String = fv(i)
                                                                    If curStr = "/" OrElse curStr = "|" Then
                                                                        If sym = "" Then
                                                                            flg1 = (curValue = spStr)
                                                                        ElseIf sym = "/" Then
                                                                            flg1 = flg1 OrElse (curValue = spStr)
                                                                        ElseIf sym = "|" Then
                                                                            flg1 = flg1 AndAlso (curValue = spStr)
                                                                        End If
                                                                        sym = curStr
                                                                        spStr = ""
                                                                    Else
                                                                        spStr &= curStr
                                                                    End If
                                                                Next
                                                                If sym = "" Then
                                                                    flg1 = (curValue = spStr)
                                                                ElseIf sym = "/" Then
                                                                    flg1 = flg1 OrElse (curValue = spStr)
                                                                ElseIf sym = "|" Then
                                                                    flg1 = flg1 AndAlso (curValue = spStr)
                                                                End If
                                                                If flg1 = False Then
                                                                    flg1 = False
                                                                    Exit For
                                                                End If
                                                            Else
                                                                ' A single value that is not equal fails at once.
                                                                ' Unlike In, there is no substring test here.
                                                                flg1 = False
                                                                Exit For
                                                            End If

                                                        End If
                                                    Case MatchField.MatchField_LessThan, MatchField.MatchField_LessThanSign
                                                        ' Numeric comparisons reject an empty or non-numeric
                                                        ' property value outright.
                                                        If curValue <> "" AndAlso IsNumeric(curValue) Then
                                                            ' A single numeric threshold is strict: rule 10
                                                            ' rejects 10 and accepts 9.5.
                                                            If IsNumeric(fv) Then
                                                                If CDbl(curValue) >= CDbl(fv) Then
                                                                    flg1 = False
                                                                    Exit For
                                                                End If
                                                            Else
                                                                '判断fv数值
                                                                If fv.Contains("|") OrElse fv.Contains("/") Then
                                                                    '并排列举
                                                                    flg1 = False
                                                                    '拆分fv,自己手动循环判断
                                                                    Dim spStr As String = ""
                                                                    ' List thresholds are compared as numbers. For
                                                                    ' LessThan, "10/20" accepts 15 because 15 < 10 is
                                                                    ' false but 15 < 20 is true. A list item that is not
                                                                    ' numeric makes CDbl throw.
                                                                    Dim sym As String = ""
                                                                    For i = 0 To fv.Length - 1
                                                                        Dim curStr As String = fv(i)
                                                                        If curStr = "/" OrElse curStr = "|" Then
                                                                            If sym = "" Then
                                                                                flg1 = CDbl(curValue) < CDbl(spStr)
                                                                            ElseIf sym = "/" Then
                                                                                flg1 = flg1 OrElse CDbl(curValue) < CDbl(spStr)
                                                                            ElseIf sym = "|" Then
                                                                                flg1 = flg1 AndAlso CDbl(curValue) < CDbl(spStr)
                                                                            End If
                                                                            sym = curStr
                                                                            spStr = ""
                                                                        Else
                                                                            spStr &= curStr
                                                                        End If
                                                                    Next
                                                                    If sym = "" Then
                                                                        flg1 = CDbl(curValue) < CDbl(spStr)
                                                                    ElseIf sym = "/" Then
                                                                        flg1 = flg1 OrElse CDbl(curValue) < CDbl(spStr)
                                                                    ElseIf sym = "|" Then
                                                                        flg1 = flg1 AndAlso CDbl(curValue) < CDbl(spStr)
                                                                    End If
                                                                    If flg1 = False Then
                                                                        flg1 = False
                                                                        Exit For
                                                                    End If
                                                                Else
                                                                    ' A rule value that is neither a number nor a list,
                                                                    ' such as "abc", fails the condition instead of
                                                                    ' throwing.
                                                                    flg1 = False
                                                                    Exit For
                                                                End If
                                                            End If
                                                        Else
                                                            flg1 = False
                                                            Exit For
                                                        End If
                                                    ' Mirror of LessThan with a strict lower bound: rule
                                                    ' 10 rejects 10 and accepts 10.1. An empty or
                                                    ' non-numeric property value fails, as in the other
                                                    ' numeric cases.
                                                    Case MatchField.MatchField_GreateThan, MatchField.MatchField_GreateThanSign
                                                        If curValue <> "" AndAlso IsNumeric(curValue) Then
                                                            If IsNumeric(fv) Then
                                                                If CDbl(curValue) <= CDbl(fv) Then
                                                                    flg1 = False
                                                                    Exit For
                                                                End If
                                                            Else
                                                                ' Lists fold the same way. "10|20" requires the
                                                                ' value to exceed both, so 15 fails and 25 passes.
                                                                If fv.Contains("|") OrElse fv.Contains("/") Then
                                                                    '并排列举
                                                                    flg1 = False
                                                                    '拆分fv,自己手动循环判断
                                                                    Dim spStr As String = ""
                                                                    Dim sym As String = ""
                                                                    For i = 0 To fv.Length - 1
                                                                        Dim curStr As String = fv(i)
                                                                        If curStr = "/" OrElse curStr = "|" Then
                                                                            If sym = "" Then
                                                                                flg1 = CDbl(curValue) > CDbl(spStr)
                                                                            ElseIf sym = "/" Then
                                                                                flg1 = flg1 OrElse CDbl(curValue) > CDbl(spStr)
                                                                            ElseIf sym = "|" Then
                                                                                flg1 = flg1 AndAlso CDbl(curValue) > CDbl(spStr)
                                                                            End If
                                                                            sym = curStr
                                                                            spStr = ""
                                                                        Else
                                                                            spStr &= curStr
                                                                        End If
                                                                    Next
                                                                    If sym = "" Then
                                                                        flg1 = CDbl(curValue) > CDbl(spStr)
                                                                    ElseIf sym = "/" Then
                                                                        flg1 = flg1 OrElse CDbl(curValue) > CDbl(spStr)
                                                                    ElseIf sym = "|" Then
                                                                        flg1 = flg1 AndAlso CDbl(curValue) > CDbl(spStr)
                                                                    End If
                                                                    If flg1 = False Then
                                                                        flg1 = False
                                                                        Exit For
                                                                    End If
                                                                Else
                                                                    flg1 = False
                                                                    Exit For
                                                                End If
                                                            End If
                                                        Else
                                                            flg1 = False
                                                            Exit For
                                                        End If
                                                    ' Inclusive lower bound: rule 10 accepts 10 and
                                                    ' rejects 9.9.
                                                    Case MatchField.MatchField_GreaterOrEqualThan, MatchField.MatchField_GreaterOrEqualThanSign
                                                        If curValue <> "" AndAlso IsNumeric(curValue) Then
                                                            If IsNumeric(fv) Then
                                                                If CDbl(curValue) < CDbl(fv) Then
                                                                    flg1 = False
                                                                    Exit For
                                                                End If
                                                            Else
                                                                ' With "5/10", a value of 7 passes, because 7 >= 5
                                                                ' holds even though 7 >= 10 does not.
                                                                If fv.Contains("|") OrElse fv.Contains("/") Then
                                                                    '并排列举
                                                                    flg1 = False
                                                                    '拆分fv,自己手动循环判断
                                                                    Dim spStr As String = ""
                                                                    Dim sym As String = ""
                                                                    For i = 0 To fv.Length - 1
                                                                        Dim curStr As String = fv(i)
                                                                        If curStr = "/" OrElse curStr = "|" Then
                                                                            If sym = "" Then
                                                                                flg1 = CDbl(curValue) >= CDbl(spStr)
                                                                            ElseIf sym = "/" Then
                                                                                flg1 = flg1 OrElse CDbl(curValue) >= CDbl(spStr)
                                                                            ElseIf sym = "|" Then
                                                                                flg1 = flg1 AndAlso CDbl(curValue) >= CDbl(spStr)
                                                                            End If
                                                                            sym = curStr
                                                                            spStr = ""
                                                                        Else
                                                                            spStr &= curStr
                                                                        End If
                                                                    Next
                                                                    If sym = "" Then
                                                                        flg1 = CDbl(curValue) >= CDbl(spStr)
                                                                    ElseIf sym = "/" Then
                                                                        flg1 = flg1 OrElse CDbl(curValue) >= CDbl(spStr)
                                                                    ElseIf sym = "|" Then
                                                                        flg1 = flg1 AndAlso CDbl(curValue) >= CDbl(spStr)
                                                                    End If
                                                                    If flg1 = False Then
                                                                        flg1 = False
                                                                        Exit For
                                                                    End If
                                                                Else
                                                                    flg1 = False
                                                                    Exit For
                                                                End If
                                                            End If
                                                        Else
                                                            flg1 = False
                                                            Exit For
                                                        End If
                                                    ' Inclusive upper bound: rule 10 accepts 10 and
                                                    ' rejects 10.5.
                                                    Case MatchField.MatchField_LessOrEqualThan, MatchField.MatchField_LessOrEqualThanSign
                                                        If curValue <> "" AndAlso IsNumeric(curValue) Then
                                                            If IsNumeric(fv) Then
                                                                If CDbl(curValue) > CDbl(fv) Then
                                                                    flg1 = False
                                                                    Exit For
                                                                End If
                                                            Else
                                                                ' With "5|10" both bounds must hold. A value of 7
                                                                ' fails 7 <= 5, so the condition fails.
                                                                If fv.Contains("|") OrElse fv.Contains("/") Then
                                                                    '并排列举
                                                                    flg1 = False
                                                                    '拆分fv,自己手动循环判断
                                                                    Dim spStr As String = ""
                                                                    Dim sym As String = ""
                                                                    For i = 0 To fv.Length - 1
                                                                        Dim curStr As String = fv(i)
                                                                        If curStr = "/" OrElse curStr = "|" Then
                                                                            If sym = "" Then
                                                                                flg1 = CDbl(curValue) <= CDbl(spStr)
                                                                            ElseIf sym = "/" Then
                                                                                flg1 = flg1 OrElse CDbl(curValue) <= CDbl(spStr)
                                                                            ElseIf sym = "|" Then
                                                                                flg1 = flg1 AndAlso CDbl(curValue) <= CDbl(spStr)
                                                                            End If
                                                                            sym = curStr
                                                                            spStr = ""
                                                                        Else
                                                                            spStr &= curStr
                                                                        End If
                                                                    Next
                                                                    If sym = "" Then
                                                                        flg1 = CDbl(curValue) <= CDbl(spStr)
                                                                    ElseIf sym = "/" Then
                                                                        flg1 = flg1 OrElse CDbl(curValue) <= CDbl(spStr)
                                                                    ElseIf sym = "|" Then
                                                                        flg1 = flg1 AndAlso CDbl(curValue) <= CDbl(spStr)
                                                                    End If
                                                                    If flg1 = False Then
                                                                        flg1 = False
                                                                        Exit For
                                                                    End If
                                                                Else
                                                                    flg1 = False
                                                                    Exit For
                                                                End If
                                                            End If
                                                        Else
                                                            flg1 = False
                                                            Exit For
                                                        End If
                                                    Case MatchField.MatchField_NotEqual, MatchField.MatchField_NotEqualSign
                                                        ' NotEqual with a single value uses equality. Only a
                                                        ' value equal to the rule text is rejected.
                                                        If curValue = "" Then
                                                            flg1 = False
                                                            Exit For
                                                        End If
                                                        '规则里面为不相等
                                                        '可能是|分割
                                                        If fv.Contains("|") OrElse fv.Contains("/") Then
                                                            '并排列举
                                                            flg1 = False
                                                            '拆分fv,自己手动循环判断
                                                            Dim spStr As String = ""
                                                            ' The list form uses exact inequality for each item.
                                                            ' "A|B" rejects a value equal to A or to B. "A/B"
                                                            ' rejects only a value equal to both, which requires
                                                            ' A and B to be the same text.
                                                            Dim sym As String = ""
                                                            For i = 0 To fv.Length - 1
                                                                Dim curStr As String = fv(i)
                                                                If curStr = "/" OrElse curStr = "|" Then
                                                                    If sym = "" Then
                                                                        flg1 = curValue <> spStr
                                                                    ElseIf sym = "/" Then
                                                                        flg1 = flg1 OrElse curValue <> spStr
                                                                    ElseIf sym = "|" Then
                                                                        flg1 = flg1 AndAlso curValue <> spStr
                                                                    End If
                                                                    sym = curStr
                                                                    spStr = ""
                                                                Else
                                                                    spStr &= curStr
                                                                End If
                                                            Next
                                                            If sym = "" Then
                                                                flg1 = curValue <> spStr
                                                            ElseIf sym = "/" Then
                                                                flg1 = flg1 OrElse curValue <> spStr
                                                            ElseIf sym = "|" Then
                                                                flg1 = flg1 AndAlso curValue <> spStr
                                                            End If
                                                            If flg1 = False Then
                                                                flg1 = False
                                                                Exit For
                                                            End If
                                                        Else
                                                            ' Unlike NotIn, a value that merely contains the
                                                            ' rule text passes, so "AB" is not rejected by "A".
                                                            If curValue = fv Then
                                                                flg1 = False
                                                                Exit For
                                                            End If
                                                        End If
                                                End Select
                                            End If
                                        End If
                                    Next

                                    '记录用于匹配的属性
                                    For Each matchedProp In lstAlreadyMatched
                                        ' For each unconstrained property, the first result key
                                        ' that contains its name and has a non-empty value is
                                        ' appended as "name∈value,". A key is not added again if
                                        ' applyProperty already mentions that name.
                                        For Each propName In dicProp.Keys
                                            ' Names are matched by substring, so an unconstrained
                                            ' property "Gj" can pick up the key "Gj_name". Keys
                                            ' are tried in the order they were added, so
                                            ' standard_floor_count and Gj_name come first.
                                            If propName.Contains(matchedProp) AndAlso Not String.IsNullOrEmpty(dicProp(propName)) Then
                                                ' The already-mentioned check is also a substring
                                                ' test on the whole applyProperty text. This
                                                ' recording runs whether or not the rule's
                                                ' conditions passed, so a failed rule can still
                                                ' leave entries behind.
                                                If Not String.IsNullOrEmpty(drs.applyProperty) AndAlso drs.applyProperty.Contains(matchedProp) Then Continue For
                                                drs.applyProperty &= propName & "∈" & dicProp(propName) & ","
                                                Exit For
                                            End If
                                        Next
                                    Next
                                Else
                                    flg1 = False
                                End If
                                ' One result can satisfy several rules. It is then added to the
                                ' list of every matching rule, and matched only records that at
                                ' least one rule applied.
                                If flg1 = True Then '遍历完形成一条规则的多个属性列表或者不含任何属性，但是有匹配到清单
                                    '所有项目编号都满足，则可以确定该项目编号，然后在规则中找到QDId、DEId
                                    Dim rid As Integer = r.id
                                    ' If the rule id has no entry in dicQDDEResult, the result is
                                    ' neither filed nor counted as matched, even though its
                                    ' conditions passed.
                                    If dicQDDEResult.ContainsKey(rid) Then
                                        '取出两个定额
                                        Dim dds As Dictionary(Of String, List(Of AutoQDDEData)) = dicQDDEResult(rid)
                                        ' Bill items are taken for the current item number. A rule
                                        ' whose bill items lack this key still files the result
                                        ' below.
                                        If dds.ContainsKey(key) Then
                                            Dim dd As List(Of AutoQDDEData) = dds(key)
                                            If dicInstanceQDDE.ContainsKey(rid) Then
                                                dicQDDEData = dicInstanceQDDE(rid)
                                            Else
                                                dicQDDEData = New Dictionary(Of String, List(Of AutoQDDEData))
                                                dicInstanceQDDE.Add(rid, dicQDDEData)
                                            End If

                                            ' When several matching results share an item number
                                            ' under one rule, the bill item list stored first is
                                            ' kept.
                                            If Not dicQDDEData.ContainsKey(key) Then dicQDDEData.Add(key, dd)
                                        End If
                                        ' The result is filed under the rule id even when that
                                        ' rule has no bill items for this item number. SaveData
                                        ' later skips such results through its ContainsKey check.
                                        If dicCalcResult.ContainsKey(rid) Then
                                            listResult = dicCalcResult(rid)
                                        Else
                                            listResult = New List(Of DataResluts)
                                            dicCalcResult.Add(rid, listResult)
                                        End If

                                        ' The same result can be placed in the lists of several
                                        ' rule ids, and the storage step can then write it more
                                        ' than once.
                                        listResult.Add(drs)
                                        If Not matched Then
                                            matched = True
                                        End If
                                    End If
                                End If
                            Next
                        End If
                        ' Results that no rule accepted are marked unmatched and collected under
                        ' their cid for the caller.
                        If Not matched Then
                            '通过构件未匹配到任何清单定额,将未匹配到清单定额的结果缓存
                            Dim unmatchedDrs As DataResluts = drs
                            ' GetUnMatchedResult and FillUnMatchedDatatable read this flag to pick
                            ' out unmatched results.
                            drs.matched = False
                            lstUnmatchResult.Add(unmatchedDrs)
                        End If
                    Next
                Next
            Else
                '未匹配到清单。加入所有工程量结果
                Dim dicCalc As Dictionary(Of String, List(Of DataResluts)) = dicQDCalculationResult(cid)
                ' A cid with no rules at all contributes every one of its results as unmatched.
                For Each lst In dicCalc.Values
                    For Each drs In lst
                        Dim t3 As DataResluts = drs
                        t3.matched = False
                        lstUnmatchResult.Add(t3)
                    Next
                Next

            End If


        Next

        '保存结果
        If dicInstanceQDDE.Count > 0 AndAlso dicCalcResult.Count > 0 Then
            ' Nothing is saved unless at least one rule produced both bill items and results.
            Select Case dataStorageType
                ' Any other storage type saves nothing, although the unmatched output has already
                ' been filled.
                Case DataStorageType.StorageBySQL
                    SaveData(mode, dicInstanceQDDE, dicCalcResult, qddeId, resultId) '保存到数据库中
                Case DataStorageType.StorageByExcel
                    SaveDataByExcel(mode, calcType, dicInstanceQDDE, dicCalcResult, qddeId, resultId) '保存到Excel中
            End Select

        End If
    End Sub

    ''' <summary>
    ''' Writes each matched result and its bill item to qddeauto and drawdesign_catalog_result_temp.
    ''' Keys of dicInstanceQDDEResult and dicCalcResult are the rule ids set in ApplyByMode.
    ''' </summary>
    Private Sub SaveData(ByVal mode As String, ByVal dicInstanceQDDEResult As Dictionary(Of Integer, Dictionary(Of String, List(Of AutoQDDEData))),
                         ByVal dicCalcResult As Dictionary(Of Integer, List(Of DataResluts)), ByRef qddeId As Integer, ByRef resultId As Integer)

        ' If either dictionary is empty there is nothing to write, and the id counters are left
        ' unchanged.
        If dicInstanceQDDEResult Is Nothing OrElse dicInstanceQDDEResult.Count = 0 OrElse dicCalcResult Is Nothing OrElse dicCalcResult.Count = 0 Then Exit Sub
        '保存到表中

        '定义变量
        Dim dd As Dictionary(Of String, List(Of AutoQDDEData)) = Nothing
        Dim sql As String = ""
        ' psId here is the rule id, and it is written into the papername column of qddeauto.
        For Each psId As Integer In dicInstanceQDDEResult.Keys
            dd = dicInstanceQDDEResult(psId)
            ' A rule id with an empty bill-item dictionary is skipped without advancing the
            ' counters.
            If dd Is Nothing OrElse dd.Count = 0 Then Continue For
            '取每一条工程量的数据项目编号
            If dicCalcResult.ContainsKey(psId) Then
                Dim lstCalcResult As List(Of DataResluts) = dicCalcResult(psId)
                If lstCalcResult Is Nothing OrElse lstCalcResult.Count = 0 Then Continue For
                For Each drs As DataResluts In lstCalcResult
                    ' The lookup uses the result's own countitem, not the item number under which
                    ' ApplyByMode filed the bill items. A result whose countitem has no entry
                    ' writes nothing.
                    If dd.ContainsKey(drs.countitem) Then
                        '保存数据到表中
                        Dim ads As List(Of AutoQDDEData) = dd(drs.countitem)
                        For Each ad In ads
                            ' Only bill items whose prop equals the current mode exactly are
                            ' written. The Excel path uses Contains instead.
                            If ad.prop <> mode Then Continue For '只取执行当前计算类型的规则项目
                            ' A bill item whose own countitem differs from the result's is
                            ' skipped, even if it sits under the same key.
                            If drs.countitem = ad.countitem Then
                                '如果工程量的子项和清单定额表中的一致、那么添加到自动清单定额表中
                                sql = String.Format("INSERT INTO qddeauto (qddeautoid,papername,fid,fno,qd_name,qd_dw,countitem,prop,addstr,calcrule,express) VALUES ({0},'{1}',{2},{3},'{4}','{5}','{6}','{7}','{8}','{9}','{10}')",
                                                    qddeId, psId, ad.parent_id, ad.qd_no, QuoteText(ad.qd_name), QuoteText(ad.qd_dw), QuoteText(ad.countitem), QuoteText(ad.prop), QuoteText(ad.addstr),
                                                    QuoteText(ad.calcrule), QuoteText(ad.express))

                                ' Both statements are built by string formatting, so every text
                                ' value goes through QuoteText. Numeric fields are inserted as
                                ' they are.
                                g_db.SqlParameters.Clear()

                                ' The return value is not checked. The ids still advance when an
                                ' insert fails.
                                If Not g_db.ExecSQLPara(sql, True, "", CommandType.Text) Then
                                End If

                                '将结果保存到结果表中
                                sql = String.Format("INSERT INTO drawdesign_catalog_result_temp " &
                                                    "(drawdesign_catalog_resultid, qddeautoid, floorfrom, floorto, papername, cptclass, fno, fid,Gj_name, position, formula, result, pfid, ps_orderid, remark, TQD, caption) " &
                                                    "VALUES ({0},{1},{2},{3},'{4}','{5}',{6},{7},'{8}','{9}','{10}','{11}',{12},{13},'{14}','{15}','{16}')",
                                                    resultId, qddeId, CInt(drs.floorfrom), CInt(drs.floorto), QuoteText(drs.papername), QuoteText(drs.cptclass), drs.fno, drs.fid, QuoteText(drs.Gj_name.Replace("∈", "∪")), QuoteText(drs.position),
                                                    QuoteText(drs.formula.Replace("∈", "∪")), QuoteText(drs.result), drs.pfid, drs.ps_orderid, QuoteText(drs.remark.Replace("∈", "∪")), QuoteText(drs.TQD), QuoteText(drs.caption))

                                ' In the statement built above, CInt requires floorfrom and
                                ' floorto to convert to integers, and Gj_name, formula and remark
                                ' must not be Nothing, because Replace is called on them directly.
                                ' An exception there leaves rows already inserted in place. The
                                ' replacement also means the stored text contains no "∈".
                                If Not g_db.ExecSQLPara(sql, True, "", CommandType.Text) Then
                                End If

                                ' Both counters advance together, so each result row's qddeautoid
                                ' points at the qddeauto row inserted just before it.
                                qddeId += 1
                                resultId += 1
                            End If

                        Next
                    End If
                Next
            End If

        Next


    End Sub

    ''' <summary>
    ''' Makes a value safe inside a single-quoted SQL literal by doubling quotes, e.g. a'b becomes
    ''' a''b. Convert.ToString turns Nothing into an empty string.
    ''' </summary>
    Private Shared Function QuoteText(ByVal value As Object) As String
        ' Only single quotes are doubled. Every other character passes through unchanged.
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Rebuilds the nested result structure with only the results whose matched flag is False.
    ''' Every cid and item number is kept even if its list ends up empty, and Nothing is returned
    ''' for empty input.
    ''' </summary>
    Private Function GetUnMatchedResult(ByVal dicQDDECalculationResult As Dictionary(Of Integer, Dictionary(Of String, List(Of DataResluts)))) As Dictionary(Of Integer, Dictionary(Of String, List(Of DataResluts)))
        ' Empty input gives Nothing rather than an empty dictionary, so callers must test for
        ' Nothing.
        If dicQDDECalculationResult Is Nothing OrElse dicQDDECalculationResult.Count = 0 Then Return Nothing
        Dim dicResult As New Dictionary(Of Integer, Dictionary(Of String, List(Of DataResluts)))
        Dim dicCalc As Dictionary(Of String, List(Of DataResluts)) = Nothing
        Dim lstResult As List(Of DataResluts) = Nothing
        For Each cid In dicQDDECalculationResult.Keys
            If dicResult.ContainsKey(cid) Then
                dicCalc = dicResult(cid)
            Else
                dicCalc = New Dictionary(Of String, List(Of DataResluts))
                dicResult.Add(cid, dicCalc)
            End If
            For Each key In dicQDDECalculationResult(cid).Keys
                If dicCalc.ContainsKey(key) Then
                    lstResult = dicCalc(key)
                Else
                    lstResult = New List(Of DataResluts)
                    dicCalc.Add(key, lstResult)
                End If
                ' Results keep their original order. An inner list that is Nothing makes this loop
                ' throw.
                For Each drs In dicQDDECalculationResult(cid)(key)
                    If Not drs.matched Then lstResult.Add(drs)
                Next
            Next
        Next
        Return dicResult
    End Function

    ''' <summary>
    ''' Builds a review table of unmatched results. It returns Nothing when there is no input or
    ''' when pact_basdata cannot be read or is empty.
    ''' </summary>
    Private Function FillUnMatchedDatatable(ByVal dicQDDECalculationResult As Dictionary(Of Integer, List(Of DataResluts))) As DataTable
        ' A table with headers and no rows can still be returned, for example when no cid appears
        ' in pact_basdata or when every result is matched.
        Dim dt As New DataTable
        Dim oc As New DataColumn
        If dicQDDECalculationResult Is Nothing OrElse dicQDDECalculationResult.Count = 0 Then Return Nothing
        '创建表头
        dt.Columns.Add("序号")
        dt.Columns.Add("工程量项目编号")
        dt.Columns.Add("构件ID")
        dt.Columns.Add("起始层号")
        dt.Columns.Add("Gj_name")
        dt.Columns.Add("位置")
        dt.Columns.Add("工程量计算公式")
        dt.Columns.Add("规则条件")
        dt.Columns.Add("未匹配原因")

        Dim sql As String = "SELECT * FROM pact_basdata"
        Dim ds As DataSet = Nothing
        Call g_db.SqlParameters.Clear()
        ' The query result decides which cids are reported. If the query fails or the table is
        ' empty, Nothing is returned.
        If Not g_db.QueryInterfacePara(sql, ds, "") OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then Return Nothing
        Dim dicExpect As New Dictionary(Of Integer, String) '保存QueryCode与专业前缀的字典
        For Each row As DataRow In ds.Tables(0).Rows
            If IsDBNull(row("QueryCode")) Then Continue For
            '将QueryCodeId和前缀加入字典
            If Not dicExpect.ContainsKey(CInt(row("QueryCode"))) Then
                dicExpect.Add(CInt(row("QueryCode")), CStr(row("PrefixName")))
            End If
        Next

        Dim lstResult As List(Of DataResluts) = Nothing
        ' Row numbers start at 1 and run across all cids in dictionary order.
        Dim index As Integer = 1
        '创建数据行
        For Each cid As Integer In dicQDDECalculationResult.Keys
            ' Only cids that appear as a QueryCode in pact_basdata produce rows. The item number
            ' column shows that cid's PrefixName.
            If Not dicExpect.ContainsKey(cid) Then Continue For
            Dim exp As String = dicExpect(cid)
            lstResult = dicQDDECalculationResult(cid)
            If lstResult Is Nothing OrElse lstResult.Count = 0 Then Continue For
            For Each drs As DataResluts In lstResult
                ' Only results with matched False become rows. Each row puts the cid's PrefixName
                ' in the item-number column and Gj_id in the component-ID column. Both the
                ' rule-condition column and the reason column receive remark.
                If drs.matched Then Continue For
                '添加行
                dt.Rows.Add(index, exp, drs.Gj_id, drs.floorfrom, drs.Gj_name, drs.position, drs.formula, drs.remark, drs.remark)
                index += 1
            Next

        Next
        Return dt
    End Function

    ''' <summary>
    ''' Runs one matching pass in TJ mode and writes matched rows to the workbook given to the
    ''' constructor instead of the database.
    ''' </summary>
    Public Function ApplyRebarQDDEByZdyResult(ByVal calcType As CalculationType, ByRef dicUnmatchedQD As Dictionary(Of Integer, List(Of DataResluts)), ByRef dicUnmatchedDE As Dictionary(Of Integer, List(Of DataResluts))) As Boolean
        ' Unlike ApplyQDDEByZdyResult, this entry point clears no temporary tables and runs a
        ' single pass. Results are loaded before the empty-input check, and for Rebar they come
        ' from GetRebarCalculationResult.
        Dim dicQDDERule As Dictionary(Of Integer, Dictionary(Of Integer, RuleData)) '获取匹配的规则。key为自动清单定额规则的ID，Value为规则数据，一条规则对应里一个字典，关联多个条件
        Dim dicQDDEResult As Dictionary(Of Integer, Dictionary(Of String, List(Of AutoQDDEData))) '获取自动清单定额结果。key为实例工程ID，value为结果字典，其中key为工程量项目编号，值为清单定额结果

        '预处理数据
        Dim apData As New AutoQDDEDataPreparation
        dicQDDERule = apData.GetMatchRule()
        dicQDDEResult = apData.GetDefaultQDDE() '获取自动清单定额结果。key为实例工程ID，value为结果字典，其中key为工程量项目编号，值为清单定额结果
        Dim dicCalcuResult As Dictionary(Of Integer, Dictionary(Of String, List(Of DataResluts))) = Nothing '工程量结果
        ' A calcType other than TJ or Rebar leaves dicCalcuResult as Nothing. ApplyByMode then
        ' returns at once and nothing is written.
        If calcType = CalculationType.TJ Then
            dicCalcuResult = apData.GetCalculationResult(True) '获取工程量结果。key为实例工程ID，value为结果字典，其中key为工程量项目编号，值为工程量结果
        ElseIf calcType = CalculationType.Rebar Then
            dicCalcuResult = apData.GetRebarCalculationResult(True)
        End If

        ' dicCalcuResult is not checked here. An empty or Nothing result set makes ApplyByMode
        ' return early, and the call still returns True.
        If dicQDDERule Is Nothing OrElse dicQDDERule.Count = 0 OrElse dicQDDEResult Is Nothing OrElse dicQDDEResult.Count = 0 Then Return False
        ' Mode stays MatchMode_TJ for every calcType. On the Excel path it does not filter bill
        ' items, because CreateGJRows numbers rows from each bill item's prop.
        Dim mode As String = MatchMode.MatchMode_TJ
        ' The counters restart at 1 on every call. On this path they are advanced but not stored.
        Dim qddeId As Integer = 1 '记录自动清单定额ID
        Dim resultId As Integer = 1 '记录工程量ID
        Dim unMatchedRebar As Dictionary(Of Integer, List(Of DataResluts)) = Nothing
        ' ApplyByMode runs even when calcType is not TJ or Rebar. That is why the unmatched output
        ' can come back as Nothing.
        Call ApplyByMode(mode, calcType, dicQDDERule, dicCalcuResult, dicQDDEResult, DataStorageType.StorageByExcel, qddeId, resultId, unMatchedRebar)

        ' dicUnmatchedDE is never assigned here, so the caller's value passes through unchanged.
        dicUnmatchedQD = unMatchedRebar
        ' True is returned once rules and bill items exist, even if the export caught an exception
        ' and displayed it.
        Return True
    End Function

    ''' <summary>
    ''' Writes matched rows, and for TJ also the rows in sgResult, to m_sheet. Any exception is
    ''' shown in a message box and not rethrown, so rows written before the failure stay in the
    ''' workbook.
    ''' </summary>
    Private Sub SaveDataByExcel(ByVal mode As String, ByVal calcType As CalculationType, ByVal dicInstanceQDDEResult As Dictionary(Of Integer, Dictionary(Of String, List(Of AutoQDDEData))),
                         ByVal dicCalcResult As Dictionary(Of Integer, List(Of DataResluts)), ByRef qddeId As Integer, ByRef resultId As Integer)
        ' Empty input writes nothing, not even the sgResult rows.
        If dicInstanceQDDEResult Is Nothing OrElse dicInstanceQDDEResult.Count = 0 OrElse dicCalcResult Is Nothing OrElse dicCalcResult.Count = 0 Then Exit Sub

        '定义变量
        Dim dd As Dictionary(Of String, List(Of AutoQDDEData)) = Nothing
        '写到一个sheet，行数超过65535时新建一个sheet
        Dim j As Integer = 1 '记录sheet序号
        Try
            ' The initial value is overwritten, because CreateGJRows resets its ByRef rowCount to
            ' 1. Only the value left after that call matters, since it places the sgResult rows.
            Dim rowStart As Integer = 1 '写到第几行
            ' m_sheet is a field passed ByRef, so when a row overflow opens a new sheet, m_sheet
            ' follows it and the sgResult rows go to the current sheet.
            Call CreateGJRows(mode, calcType, dicInstanceQDDEResult, dicCalcResult, rowStart, qddeId, resultId, m_workbook, m_sheet, j)

            ' sgResult rows are written only for TJ. For Rebar the collection is ignored.
            If calcType = CalculationType.TJ Then
                ' rowStart has been advanced by the first call, so the sgResult rows follow the
                ' matched rows without a gap.
                Call CreateGJRows(mode, calcType, sgResult, rowStart, qddeId, resultId, m_workbook, m_sheet, j)
            End If
        Catch ex As Exception
            ' After the message box is dismissed, ApplyByMode finishes normally, so callers see
            ' the save as complete.
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the eight-column rebar header into row 0. Data rows start at row 1.
    ''' </summary>
    Public Shared Sub ExcelGJHead(ByVal workbook As HSSFWorkbook, ByVal curSheet As HSSFSheet, ByVal headStr As String)
        ' Gridlines are hidden, unlike on the TJ sheet, so only cell borders show lines.
        curSheet.DisplayGridlines = False

        '创建表头
        Dim _hssfFont16 As HSSFFont = workbook.CreateFont
        _hssfFont16.FontHeightInPoints = 16
        _hssfFont16.Boldweight = HSSFFont.BOLDWEIGHT_BOLD
        Dim _HssfCellStyle16 As HSSFCellStyle = workbook.CreateCellStyle
        _HssfCellStyle16.SetFont(_hssfFont16)
        _HssfCellStyle16.Alignment = HorizontalAlignment.Center
        _HssfCellStyle16.VerticalAlignment = VerticalAlignment.Center
        _HssfCellStyle16.WrapText = True
        '设置列宽
        curSheet.SetColumnWidth(0, 256 * 10)
        curSheet.SetColumnWidth(1, 256 * 20)
        curSheet.SetColumnWidth(2, 256 * 15)
        curSheet.SetColumnWidth(3, 256 * 10)
        curSheet.SetColumnWidth(4, 256 * 10)
        curSheet.SetColumnWidth(5, 256 * 15)
        curSheet.SetColumnWidth(6, 256 * 40)
        curSheet.SetColumnWidth(7, 256 * 20)

        '--set top row
        Dim _hssfFont11 As HSSFFont = workbook.CreateFont
        _hssfFont11.FontHeightInPoints = 11
        _hssfFont11.Boldweight = HSSFFont.BOLDWEIGHT_BOLD
        Dim _HssfCellStyle11 As HSSFCellStyle = workbook.CreateCellStyle
        _HssfCellStyle11.SetFont(_hssfFont11)
        _HssfCellStyle11.Alignment = HorizontalAlignment.Center
        _HssfCellStyle11.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        _HssfCellStyle11.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        _HssfCellStyle11.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        _HssfCellStyle11.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        _HssfCellStyle11.WrapText = True

        Dim cell As HSSFCell
        ' Eight header cells are written, covering columns 0 to 7, the same range that the Rebar
        ' branch of CreateCells fills.
        Dim row As HSSFRow = curSheet.CreateRow(0)
        cell = row.CreateCell(0)
        cell.SetCellValue("序号")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(1)
        cell.SetCellValue("标准层号")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(2)
        cell.SetCellValue("构件类型")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(3)
        cell.SetCellValue("构件序号")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(4)
        cell.SetCellValue("构件ID")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(5)
        cell.SetCellValue("规则条件")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(6)
        cell.SetCellValue("钢筋特征")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(7)
        cell.SetCellValue("钢筋工程量")
        cell.CellStyle = _HssfCellStyle11

        ' Sets portrait orientation on A3 paper.
        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = CShort(PaperSize.A3)
    End Sub

    ''' <summary>
    ''' Writes one row per matched result and bill item pair. rowCount is reset to 1 here, so
    ''' writing always starts just below the header whatever the caller passed.
    ''' </summary>
    Private Sub CreateGJRows(ByVal mode As String, ByVal calcType As CalculationType, ByVal dicInstanceQDDEResult As Dictionary(Of Integer, Dictionary(Of String, List(Of AutoQDDEData))),
                         ByVal dicCalcResult As Dictionary(Of Integer, List(Of DataResluts)), ByRef rowCount As Integer, ByRef qddeId As Integer, ByRef resultId As Integer,
                         ByRef workbook As HSSFWorkbook, ByRef curSheet As HSSFSheet, ByRef sheetNum As Integer)

        rowCount = 1
        Dim aRow As HSSFRow
        Dim aCell As HSSFCell

        Dim dd As Dictionary(Of String, List(Of AutoQDDEData)) = Nothing
        ' f22 counts component-mode bill items written in this call. f25 counts catalog-mode items
        ' since the last component item. Both start at 0 on each call.
        Dim f22 As Integer = 0
        Dim f25 As Integer = 0

        '获取每个工程量对应的自动清单定额
        Dim drs As New DataResluts
        Dim ad As New AutoQDDEData


        ' Rule ids are walked in dictionary order, and within each rule the results in the order
        ' ApplyByMode filed them, so row order follows matching order.
        For Each psId As Integer In dicInstanceQDDEResult.Keys

            dd = dicInstanceQDDEResult(psId)
            If dd Is Nothing OrElse dd.Count = 0 Then Continue For
            '取每一条工程量的数据项目编号
            If dicCalcResult.ContainsKey(psId) Then
                Dim lstCalcResult As List(Of DataResluts) = dicCalcResult(psId)
                If lstCalcResult Is Nothing OrElse lstCalcResult.Count = 0 Then Continue For
                For Each curDrs As DataResluts In lstCalcResult
                    If dd.ContainsKey(curDrs.countitem) Then
                        '保存数据到表中
                        Dim ads As List(Of AutoQDDEData) = dd(curDrs.countitem)
                        ' Every bill item under the result's countitem is written, whatever its
                        ' prop. The prop only decides the sequence number.
                        For Each curAd As AutoQDDEData In ads
                            If curDrs.countitem = curAd.countitem Then
                                Dim tmpd = curDrs
                                Dim tmpad = curAd

                                '循环CalculateResult行写EXCEL文件
                                Dim returnStr As String = String.Empty
                                ' Component items are numbered 1, 2, 3. Catalog items that follow
                                ' are numbered n.1, n.2 under the last component number n, and
                                ' catalog items before any component item get 0.1, 0.2. A prop
                                ' containing neither mode gets an empty number.
                                If tmpad.prop.Contains(MatchMode.MatchMode_TJ) Then
                                    f22 += 1
                                    f25 = 0
                                    returnStr = CStr(f22)
                                ElseIf tmpad.prop.Contains(MatchMode.MatchMode_CATALOG) Then
                                    f25 += 1
                                    returnStr = CStr(f22) & "." & CStr(f25)
                                End If
                                ' CreateCells advances rowCount and may replace curSheet and
                                ' sheetNum. This loop keeps using the updated values through the
                                ' ByRef parameters.
                                Call CreateCells(returnStr, curAd, curDrs, calcType, rowCount, workbook, curSheet, sheetNum)


                                ' The ids are only counted here. Nothing is stored with them on
                                ' the Excel path.
                                qddeId += 1
                                resultId += 1

                                drs = curDrs
                                ad = curAd
                            End If
                        Next
                    End If

                Next
            End If

        Next

    End Sub

    ''' <summary>
    ''' Appends the sgResult rows with no bill item. Their sequence numbers start at the incoming
    ''' rowcount, so rowcount 40 gives 40, 41 and so on. Every item in the collection must be a
    ''' DataResluts or the loop throws.
    ''' </summary>
    Private Sub CreateGJRows(ByVal mode As String, ByVal calcType As CalculationType, ByVal CalcResult As Microsoft.VisualBasic.Collection,
                         ByRef rowcount As Integer, ByRef qddeId As Integer, ByRef resultId As Integer, ByRef workbook As HSSFWorkbook, ByRef curSheet As HSSFSheet,
                            ByRef sheetNum As Integer)
        Dim aRow As HSSFRow
        Dim aCell As HSSFCell

        ' tmprowcount keeps counting across an overflow even though rowcount drops back to 1, so
        ' sequence numbers continue unbroken on the new sheet.
        Dim tmprowcount As Integer = rowcount
        ' Items are read in collection order. This method does not clear the collection, so
        ' another export on the same instance writes them again.
        For Each tmd As DataResluts In CalcResult
            Dim drs As DataResluts = tmd
            ' The bill item is passed as Nothing, so CreateCells takes the number, name, unit and
            ' prop from the result. This overload is called only for TJ, whose branch handles a
            ' missing bill item. The Rebar branch reads autoQDDE directly.
            Call CreateCells(CStr(tmprowcount), Nothing, drs, calcType, rowcount, workbook, curSheet, sheetNum)
            tmprowcount += 1

            qddeId += 1
            resultId += 1
        Next
    End Sub

    ''' <summary>
    ''' Writes one data row at rowCount and advances it. When the .xls row limit is reached, it
    ''' moves to a new sheet through the ByRef curSheet.
    ''' </summary>
    Private Sub CreateCells(ByVal resultNo As String, ByVal autoQDDE As AutoQDDEData, ByVal drs As DataResluts, ByVal calcType As CalculationType, ByRef rowCount As Integer,
                         ByRef workbook As HSSFWorkbook, ByRef curSheet As HSSFSheet, ByRef sheetNum As Integer)

        Dim aRow As HSSFRow = Nothing
        ' The row is created at the current counter before it is advanced, so after the call
        ' rowCount names the next free row.
        aRow = curSheet.CreateRow(rowCount)
        rowCount += 1

        Dim prop As String = ""
        ' Without a bill item the characteristics cell stays empty and the TJ columns take the
        ' number, name, unit and prop from the result itself.
        If autoQDDE IsNot Nothing Then
            prop = GetDynamicCharacteristics(autoQDDE, drs)
        End If

        '写单元格
        Dim aCell As HSSFCell = Nothing
        ' The TJ branch fills columns 0 to 22, matching the 23 columns set up by ExcelTJHead.
        If calcType = CalculationType.TJ Then
            aCell = aRow.CreateCell(0)
            aCell.CellStyle = cellStyle
            aCell.SetCellValue(prop)

            aCell = aRow.CreateCell(1)
            aCell.CellStyle = cellStyle
            ' Each of columns 1 to 4 uses the bill item's value, or the result's own field when no
            ' bill item is given.
            If autoQDDE Is Nothing Then
                aCell.SetCellValue(drs.qd_no)
            Else
                aCell.SetCellValue(autoQDDE.qd_no)
            End If

            aCell = aRow.CreateCell(2)
            aCell.CellStyle = cellStyle
            If autoQDDE Is Nothing Then
                aCell.SetCellValue(drs.qd_na)
            Else
                aCell.SetCellValue(autoQDDE.qd_name)
            End If

            aCell = aRow.CreateCell(3)
            aCell.CellStyle = cellStyle
            If autoQDDE Is Nothing Then
                aCell.SetCellValue(drs.dw)
            Else
                aCell.SetCellValue(autoQDDE.qd_dw)
            End If

            aCell = aRow.CreateCell(4)
            aCell.CellStyle = cellStyle
            If autoQDDE Is Nothing Then
                aCell.SetCellValue(drs.pro)
            Else
                aCell.SetCellValue(autoQDDE.prop)
            End If
            aCell = aRow.CreateCell(5)
            aCell.CellStyle = cellStyle
            ' Column 5 holds the sequence number built by the caller, such as "3" or "3.2".
            aCell.SetCellValue(resultNo)

            aCell = aRow.CreateCell(6)
            aCell.CellStyle = cellStyle
            aCell.SetCellValue(drs.floorfrom)

            aCell = aRow.CreateCell(7)
            aCell.CellStyle = cellStyle
            aCell.SetCellValue(drs.floorto)

            aCell = aRow.CreateCell(8)
            aCell.CellStyle = cellStyle
            aCell.SetCellValue(drs.papername)

            aCell = aRow.CreateCell(9)
            aCell.CellStyle = cellStyle
            aCell.SetCellValue(drs.cptclass)

            aCell = aRow.CreateCell(10)
            aCell.CellStyle = cellStyle
            aCell.SetCellValue(drs.fno)

            aCell = aRow.CreateCell(11)
            aCell.CellStyle = cellStyle
            aCell.SetCellValue(drs.fid)

            aCell = aRow.CreateCell(12)
            aCell.CellStyle = cellStyle
            aCell.SetCellValue(drs.Gj_name)

            aCell = aRow.CreateCell(13)
            aCell.CellStyle = cellStyle
            aCell.SetCellValue(drs.position)

            aCell = aRow.CreateCell(14)
            aCell.CellStyle = cellStyle
            aCell.SetCellValue(drs.formula)

            aCell = aRow.CreateCell(15)
            aCell.CellStyle = cellStyle
            aCell.SetCellValue(drs.result)

            aCell = aRow.CreateCell(16)
            aCell.CellStyle = cellStyle
            aCell.SetCellValue(drs.pfid)

            aCell = aRow.CreateCell(17)
            aCell.CellStyle = cellStyle
            aCell.SetCellValue(drs.qdde_orderid)

            aCell = aRow.CreateCell(18)
            aCell.CellStyle = cellStyle
            aCell.SetCellValue(drs.remark)
            aCell = aRow.CreateCell(19)
            aCell.CellStyle = cellStyle
            aCell.SetCellValue(drs.TQD)

            aCell = aRow.CreateCell(20)
            aCell.CellStyle = cellStyle
            aCell.SetCellValue(drs.guid)
            aCell = aRow.CreateCell(21)
            aCell.CellStyle = cellStyle
            aCell.SetCellValue(drs.singleName)

            aCell = aRow.CreateCell(22)
            aCell.CellStyle = cellStyle
            aCell.SetCellValue(drs.projectName)
        ElseIf calcType = CalculationType.Rebar Then
            aCell = aRow.CreateCell(0)
            aCell.CellStyle = cellStyle
            aCell.SetCellValue(autoQDDE.qd_no)

            aCell = aRow.CreateCell(1)
            aCell.CellStyle = cellStyle
            aCell.SetCellValue(autoQDDE.qd_name)

            aCell = aRow.CreateCell(2)
            aCell.CellStyle = cellStyle
            aCell.SetCellValue(autoQDDE.qd_dw)

            aCell = aRow.CreateCell(3)
            aCell.CellStyle = cellStyle
            aCell.SetCellValue(autoQDDE.prop)

            aCell = aRow.CreateCell(4)
            aCell.CellStyle = cellStyle
            aCell.SetCellValue(drs.fid)

            aCell = aRow.CreateCell(5)
            aCell.CellStyle = cellStyle
            aCell.SetCellValue(drs.result)

            aCell = aRow.CreateCell(6)
            aCell.CellStyle = cellStyle
            aCell.SetCellValue(autoQDDE.characteristics)

            aCell = aRow.CreateCell(7)
            aCell.CellStyle = cellStyle
            aCell.SetCellValue(resultNo)

        End If

        ' An .xls sheet holds rows 0 to 65535. When the counter reaches 65535, the next row goes
        ' to a new sheet with its own header in row 0, and writing resumes at row 1. A calcType
        ' not listed below keeps the same sheet and counter.
        If rowCount >= 65535 Then
            ' Writing row 65534 raises the counter to 65535, so each sheet holds data rows 1 to
            ' 65534 under its header.
            sheetNum += 1
            Select Case calcType
                Case CalculationType.TJ
                    ' TJ overflow sheets are named "Sheet" plus the number, while FBQDDE and
                    ' CSQDDE sheets use their mode text as the prefix. All three use the TJ header
                    ' layout.
                    curSheet = workbook.CreateSheet("Sheet" & CStr(sheetNum))
                    Call ExcelTJHead(workbook, curSheet, "规则条件")
                Case CalculationType.FBQDDE
                    curSheet = workbook.CreateSheet(MatchMode.MatchMode_CATALOG & CStr(sheetNum))
                    Call ExcelTJHead(workbook, curSheet, MatchMode.MatchMode_CATALOG)
                Case CalculationType.CSQDDE
                    curSheet = workbook.CreateSheet(MatchMode.MatchMode_Config & CStr(sheetNum))
                    Call ExcelTJHead(workbook, curSheet, MatchMode.MatchMode_Config)
                Case CalculationType.Rebar
                    ' NameOf yields the member name itself, so these sheets are named
                    ' "MatchMode_REBAR" followed by the sheet number.
                    curSheet = workbook.CreateSheet(NameOf(MatchMode.MatchMode_REBAR) & CStr(sheetNum))
                    Call ExcelGJHead(workbook, curSheet, MatchMode.MatchMode_REBAR)
            End Select
            rowCount = 1
        End If

    End Sub

    ''' <summary>
    ''' Builds the numbered characteristics text. First come the bill item's own lines, then the
    ''' applied properties as "name|value", then the lines that mention floorfrom. Each line has the
    ''' form "n、text" followed by CRLF.
    ''' </summary>
    Public Function GetDynamicCharacteristics(ByVal billItem As AutoQDDEData,
                                                  ByVal calcItem As DataResluts) As String

        ' prop collects the numbered output, and no carries the next number across all three
        ' sections.
        Dim prop As String = ""
        Dim propsFromFloor As String = ""
        Dim no As Integer = 1

        If Not String.IsNullOrEmpty(billItem.characteristics) Then
            ' Splitting on LF alone leaves the CR of CRLF text at the end of each line, and that
            ' CR is kept in the output.
            Dim arrCusPro() As String = billItem.characteristics.Split(ControlChars.Lf)
            For Each cus In arrCusPro
                If String.IsNullOrEmpty(cus) Then Continue For
                ' NameOf gives the literal "floorfrom". Characteristic lines containing it are
                ' held back and numbered after the applied properties.
                If cus.Contains(NameOf(calcItem.floorfrom)) Then
                    propsFromFloor = propsFromFloor + cus + "∑"
                Else
                    ' For example, characteristics "a", "floorfrom 1", "b" on separate lines with
                    ' applyProperty "Gj_name∈KZ1," give "1、a", "2、b", "3、Gj_name|KZ1" and
                    ' "4、floorfrom 1".
                    prop = prop + String.Format("{0}、", no) + cus + vbCrLf
                    no = no + 1
                End If
            Next
        End If

        ' Each applied entry must split on "∈" into a name and a non-empty value, or it is skipped
        ' without using up a number.
        If Not String.IsNullOrEmpty(calcItem.applyProperty) Then
            ' applyProperty is split on commas, so a value containing a comma is cut there. The
            ' trailing comma written by ApplyByMode leaves an empty last entry, which is skipped.
            Dim arrProps() As String = calcItem.applyProperty.Split(","c)
            For Each ap In arrProps
                If String.IsNullOrEmpty(ap) Then Continue For
                Dim arrIt() As String = ap.Split("∈"c)
                ' The numbering runs on from the characteristics lines. For example, with two
                ' characteristics lines the first applied property is numbered 3.
                If arrIt.Length < 2 OrElse String.IsNullOrEmpty(arrIt(1)) Then Continue For
                prop = prop + String.Format("{0}、", no) + arrIt(0) + "|" + arrIt(1) + vbCrLf
                no = no + 1
            Next
        End If

        If Not String.IsNullOrEmpty(propsFromFloor) Then
            ' The held-back lines were joined with "∑", so a line that itself contains "∑" comes
            ' out here as several numbered lines.
            Dim arrP() As String = propsFromFloor.Split("∑"c)
            For Each p In arrP
                If String.IsNullOrEmpty(p) Then Continue For
                prop = prop + String.Format("{0}、", no) + p + vbCrLf
                no = no + 1
            Next
        End If

        ' An empty string is returned when there are no characteristics lines and no usable
        ' applied properties.
        Return prop
    End Function

    ''' <summary>
    ''' Writes the 23-column header used by the TJ, FBQDDE and CSQDDE sheets into row 0, with
    ''' gridlines shown, unlike the rebar sheet.
    ''' </summary>
    Public Shared Sub ExcelTJHead(ByVal workbook As HSSFWorkbook, ByVal curSheet As HSSFSheet, ByVal headStr As String)
        ' Gridlines stay visible, unlike on the rebar sheet.
        curSheet.DisplayGridlines = True

        '创建表头
        Dim _hssfFont16 As HSSFFont = workbook.CreateFont
        _hssfFont16.FontHeightInPoints = 16
        _hssfFont16.Boldweight = HSSFFont.BOLDWEIGHT_BOLD
        Dim _HssfCellStyle16 As HSSFCellStyle = workbook.CreateCellStyle
        _HssfCellStyle16.SetFont(_hssfFont16)
        _HssfCellStyle16.Alignment = HorizontalAlignment.CenterSelection
        _HssfCellStyle16.VerticalAlignment = VerticalAlignment.Center
        _HssfCellStyle16.WrapText = True
        '设置列宽
        curSheet.SetColumnWidth(0, 256 * 10)
        curSheet.SetColumnWidth(1, 256 * 15)
        curSheet.SetColumnWidth(2, 256 * 30)
        curSheet.SetColumnWidth(3, 256 * 15)
        curSheet.SetColumnWidth(4, 256 * 15)
        curSheet.SetColumnWidth(5, 256 * 15)
        curSheet.SetColumnWidth(6, 256 * 15)
        curSheet.SetColumnWidth(7, 256 * 15)
        curSheet.SetColumnWidth(8, 256 * 15)
        curSheet.SetColumnWidth(9, 256 * 15)
        curSheet.SetColumnWidth(10, 256 * 15)
        curSheet.SetColumnWidth(11, 256 * 15)
        curSheet.SetColumnWidth(12, 256 * 15)
        curSheet.SetColumnWidth(13, 256 * 15)
        curSheet.SetColumnWidth(14, 256 * 50)
        curSheet.SetColumnWidth(15, 256 * 15)
        curSheet.SetColumnWidth(16, 256 * 15)
        curSheet.SetColumnWidth(17, 256 * 15)
        curSheet.SetColumnWidth(18, 256 * 15)
        curSheet.SetColumnWidth(19, 256 * 15)
        curSheet.SetColumnWidth(20, 256 * 15)
        curSheet.SetColumnWidth(21, 256 * 15)
        curSheet.SetColumnWidth(22, 256 * 15)

        '--set top row
        Dim _hssfFont11 As HSSFFont = workbook.CreateFont
        _hssfFont11.FontHeightInPoints = 11
        _hssfFont11.Boldweight = HSSFFont.BOLDWEIGHT_BOLD
        Dim _HssfCellStyle11 As HSSFCellStyle = workbook.CreateCellStyle
        _HssfCellStyle11.SetFont(_hssfFont11)
        _HssfCellStyle11.Alignment = HorizontalAlignment.Center
        _HssfCellStyle11.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        _HssfCellStyle11.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        _HssfCellStyle11.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        _HssfCellStyle11.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        _HssfCellStyle11.WrapText = True

        Dim cell As HSSFCell
        ' The 23 labels cover columns 0 to 22, the same range the TJ branch of CreateCells fills.
        ' Column 0 receives the numbered characteristics text.
        Dim row As HSSFRow = curSheet.CreateRow(0)
        cell = row.CreateCell(0)
        cell.SetCellValue("钢筋特征")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(1)
        cell.SetCellValue("序号")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(2)
        cell.SetCellValue("标准层号")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(3)
        cell.SetCellValue("构件类型")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(4)
        cell.SetCellValue("构件序号")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(5)
        cell.SetCellValue("钢筋工程量")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(6)
        cell.SetCellValue("开始楼层")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(7)
        cell.SetCellValue("结束楼层")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(8)
        cell.SetCellValue("图纸名称")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(9)
        cell.SetCellValue("工程量项目编号")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(10)
        cell.SetCellValue("附录号")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(11)
        cell.SetCellValue("构件ID")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(12)
        cell.SetCellValue("Gj_name")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(13)
        cell.SetCellValue("位置")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(14)
        cell.SetCellValue("工程量计算公式")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(15)
        cell.SetCellValue("规则条件")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(16)
        cell.SetCellValue("pfid")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(17)
        cell.SetCellValue("ps_orderid")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(18)
        cell.SetCellValue("含量项目")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(19)
        cell.SetCellValue("TQD")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(20)
        cell.SetCellValue("GUID")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(21)
        cell.SetCellValue("单体名称")
        cell.CellStyle = _HssfCellStyle11
        cell = row.CreateCell(22)
        cell.SetCellValue("工程名称")
        cell.CellStyle = _HssfCellStyle11


        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = CShort(PaperSize.A3)
    End Sub


End Class
