' Matches computed takeoff items against user-defined rules and writes the results into two work
' tables: pub_cpt_item_detail_auto holds the bill and quota entries, and ins_compute_result_auto
' holds the item rows tied to them. A public entry method first clears both tables. It then loads
' the rules, the default rule-to-entry mappings and the calculation results through
' AutoQDDEDataPreparation, and calls ApplyByMode once per entry kind, "清单" and then "定额".
' ApplyByMode tests every item of each class against that class's rules, keeps copies of matching
' items per rule, collects the rest as unmatched, and hands the matches to SaveData. SaveData
' inserts each entry once and one result row per matching item and entry, numbering rows from two
' counters that are passed by reference through both passes. When Auto mode is set, ReplaceRemark
' rebuilds an item's remark text from a feature table before its row is written.
Imports SqlDbOperating
Namespace TJ
''' <summary>
''' 自动化应用定额清单标题的类
''' </summary>
''' <remarks></remarks>
Public Class AutoQDDEApplication
    ''' <summary>
    ''' 应用清单定额依据自定义数据
    ''' </summary>
    ''' <param name="dicUnmatchedQD">未匹配规则且未匹配到清单</param>
    ''' <param name="dicUnmatchedDE">未匹配规则且未匹配到定额</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ApplyQDDEByZdyResult(ByRef dicUnmatchedQD As Dictionary(Of Integer, List(Of DataResluts)), ByRef dicUnmatchedDE As Dictionary(Of Integer, List(Of DataResluts)), Optional AutoMode As AutoMode = AutoMode.None) As Boolean
        '过滤掉清单和定额，并将计算结果分为清单和定额
        Dim dataPreparation = New AutoQDDEDataPreparation

        '获取自动匹配规则
        Dim dicRuleData As Dictionary(Of Integer, Dictionary(Of Integer, RuleData)) = dataPreparation.GetMatchRule
        '获取默认清单定额对应关系
        Dim dicQDDEResult As Dictionary(Of Integer, Dictionary(Of String, List(Of AutoQDDEData))) = dataPreparation.GetDefaultQDDE()

        '获取按自定义规则计算的结果
        Dim dicResult As Dictionary(Of Integer, Dictionary(Of String, List(Of DataResluts))) = dataPreparation.GetCalculationResult(True, ResultMode.TJ)
        ' Both work tables are emptied before the rule check below, so a call that returns False
        ' still leaves them empty. Emptying them first also means the ids counted from 1 below do
        ' not meet rows left by an earlier run.
        Dim strDeleteSql As String = ""
        strDeleteSql = "delete from pub_cpt_item_detail_auto"
        g_db.ExecSQLPara(strDeleteSql, True, "", CommandType.Text)
        strDeleteSql = "delete from ins_compute_result_auto"
        g_db.ExecSQLPara(strDeleteSql, True, "", CommandType.Text)
        ' Without rules or rule-to-entry mappings nothing can match, so the method returns False
        ' and leaves both ByRef outputs untouched.
        If dicRuleData Is Nothing OrElse dicRuleData.Count = 0 OrElse dicQDDEResult Is Nothing OrElse dicQDDEResult.Count = 0 Then
            Return False
        End If

        '定义mode
        Dim mode As String = "清单"
        '清单定额起始id
        Dim qddeId As Integer = 1
        ' qddeId and resultId are passed ByRef through both ApplyByMode calls into SaveData, so
        ' the 定额 pass continues numbering where the 清单 pass stopped. For example, if the 清单 pass
        ' inserts 5 entries and 12 results, the 定额 rows start at 6 and 13.
        Dim resultId As Integer = 1
        ' Receives the per-class unmatched lists from the 清单 pass. It stays Nothing if ApplyByMode
        ' returns early on empty input.
        Dim dicUnmatchedQDDEResult As Dictionary(Of Integer, List(Of DataResluts)) = Nothing

        ''按照自定义规则匹配并插入数据清单
        ApplyByMode(mode, dicRuleData, dicResult, dicQDDEResult, qddeId, resultId, dicUnmatchedQDDEResult, AutoMode, Nothing)

        ' The same rules and mappings are reused in this pass. SaveData writes only entries whose
        ' prop equals the mode string, so this pass stores the quota side of each mapping.
        mode = "定额"
        '按照自定义规则匹配并插入数据定额
        dicResult = dataPreparation.GetCalculationResult(True, ResultMode.TJ)
        Dim dicUnmatchedDEDDEResult As Dictionary(Of Integer, List(Of DataResluts)) = Nothing

        ' ApplyByMode replaces whatever this variable holds with a new dictionary, unless it
        ' returns early on empty input.
        ApplyByMode(mode, dicRuleData, dicResult, dicQDDEResult, qddeId, resultId, dicUnmatchedDEDDEResult, AutoMode, Nothing)
        ' The outputs are assigned only here, after both passes, so a caller receives them only
        ' when True is returned.
        dicUnmatchedQD = dicUnmatchedQDDEResult
        dicUnmatchedDE = dicUnmatchedDEDDEResult
        Return True
    End Function

    ''' <summary>
    ''' Runs the 清单 pass of the same procedure, with results fetched in ResultMode.WaterCalc and
    ''' lisShowChara handed on to ApplyByMode. Table clearing, the early False return and the shared
    ''' id counters work the same way as in ApplyQDDEByZdyResult.
    ''' </summary>
    Public Function ApplyQDByZdyResult(lisShowChara As List(Of String), ByRef dicUnmatchedQD As Dictionary(Of Integer, List(Of DataResluts)), ByRef dicUnmatchedDE As Dictionary(Of Integer, List(Of DataResluts)), Optional AutoMode As AutoMode = AutoMode.None) As Boolean
        '过滤掉清单和定额，并将计算结果分为清单和定额
        Dim dataPreparation = New AutoQDDEDataPreparation

        '获取自动匹配规则
        Dim dicRuleData As Dictionary(Of Integer, Dictionary(Of Integer, RuleData)) = dataPreparation.GetMatchRule
        '获取默认清单定额对应关系
        Dim dicQDDEResult As Dictionary(Of Integer, Dictionary(Of String, List(Of AutoQDDEData))) = dataPreparation.GetDefaultQDDE()

        '获取按自定义规则计算的结果
        Dim dicResult As Dictionary(Of Integer, Dictionary(Of String, List(Of DataResluts))) = dataPreparation.GetCalculationResult(True, ResultMode.WaterCalc)
        ' Both tables are cleared before the rule check, so even a False return leaves them empty.
        Dim strDeleteSql As String = ""
        strDeleteSql = "delete from pub_cpt_item_detail_auto"
        g_db.ExecSQLPara(strDeleteSql, True, "", CommandType.Text)
        strDeleteSql = "delete from ins_compute_result_auto"
        g_db.ExecSQLPara(strDeleteSql, True, "", CommandType.Text)
        ' Returns False with both ByRef outputs left as the caller passed them.
        If dicRuleData Is Nothing OrElse dicRuleData.Count = 0 OrElse dicQDDEResult Is Nothing OrElse dicQDDEResult.Count = 0 Then
            Return False
        End If

        '定义mode
        Dim mode As String = "清单"
        '清单定额起始id
        Dim qddeId As Integer = 1
        ' resultId numbers the rows of ins_compute_result_auto. Both counters start at 1 because
        ' the tables were just emptied.
        Dim resultId As Integer = 1
        Dim dicUnmatchedQDDEResult As Dictionary(Of Integer, List(Of DataResluts)) = Nothing

        ''按照自定义规则匹配并插入数据清单
        ApplyByMode(mode, dicRuleData, dicResult, dicQDDEResult, qddeId, resultId, dicUnmatchedQDDEResult, AutoMode, lisShowChara)

        mode = "定额"
        Dim dicUnmatchedDEDDEResult As Dictionary(Of Integer, List(Of DataResluts)) = Nothing

        ' The unmatched-清单 output is whatever ApplyByMode produced: a new dictionary with one key
        ' per class, or Nothing when ApplyByMode returned early.
        dicUnmatchedQD = dicUnmatchedQDDEResult
        dicUnmatchedDE = dicUnmatchedDEDDEResult
        Return True
    End Function

    ''' <summary>
    ''' 按照不同模式应用数据
    ''' </summary>
    ''' <param name="mode">模式清单定额</param>
    ''' <param name="dicRuleData"></param>
    ''' <param name="dicQDCalculationResult">清单依据定义匹配的类型为清单的计算项目</param>
    ''' <param name="dicQDDEResult">清单定额对应关系</param>
    ''' <param name="dicUnmatchedResult"></param>
    ''' <remarks></remarks>
    Private Sub ApplyByMode(mode As String, dicRuleData As Dictionary(Of Integer, Dictionary(Of Integer, RuleData)), dicQDCalculationResult As Dictionary(Of Integer, Dictionary(Of String, List(Of DataResluts))),
                            dicQDDEResult As Dictionary(Of Integer, Dictionary(Of String, List(Of AutoQDDEData))), ByRef qddeId As Integer, ByRef resultId As Integer, ByRef dicUnmatchedResult As Dictionary(Of Integer, List(Of DataResluts)), AutoSort As AutoMode, lisCharacter As List(Of String))
        ' Any missing or empty input ends the sub before dicUnmatchedResult is reset, so the
        ' caller's variable keeps its previous value (Nothing from both public callers) and
        ' SaveData is not reached.
        If dicRuleData Is Nothing OrElse dicRuleData.Count = 0 OrElse dicQDCalculationResult Is Nothing OrElse dicQDCalculationResult.Count = 0 OrElse dicQDDEResult Is Nothing OrElse dicQDDEResult.Count = 0 Then
            Return
        End If
        ' Keyed by rule id, then by countItem. Holds only the mapping lists that at least one item
        ' actually matched under that rule, which is the subset of dicQDDEResult that SaveData
        ' writes. The lists are the same objects as in dicQDDEResult.
        Dim dicInstanceQDDEResult As New Dictionary(Of Integer, Dictionary(Of String, List(Of AutoQDDEData)))
        Dim dicInstance As Dictionary(Of String, List(Of AutoQDDEData)) = Nothing
        ' Keyed by rule id. Holds copies of every item that passed that rule; an item passing
        ' three rules is copied three times, and each copy carries that rule's dynamicProperty.
        Dim dicResult As New Dictionary(Of Integer, List(Of DataResluts))
        Dim lisResult As List(Of DataResluts) = Nothing
        ' A new dictionary replaces the caller's, so unmatched lists from an earlier call are
        ' never appended to.
        dicUnmatchedResult = New Dictionary(Of Integer, List(Of DataResluts))

        Dim lisUnmatchedResult As List(Of DataResluts) = Nothing
        ' The keys of dicQDCalculationResult are class ids. dicRuleData uses the same ids, and
        ' within a class the rules are keyed by their own ids.
        For Each qddeClassId As Integer In dicQDCalculationResult.Keys
            ' Each class gets an unmatched list even when all its items match, so the output has
            ' one key per class, possibly with an empty list.
            If dicUnmatchedResult.ContainsKey(qddeClassId) Then
                lisUnmatchedResult = dicUnmatchedResult(qddeClassId)
            Else
                lisUnmatchedResult = New List(Of DataResluts)
                dicUnmatchedResult.Add(qddeClassId, lisUnmatchedResult)
            End If
            ' Rules are tried only against items of the class they belong to.
            If dicRuleData.ContainsKey(qddeClassId) Then
                Dim dicRule As Dictionary(Of Integer, RuleData) = dicRuleData(qddeClassId)
                Dim dicOneTypeClass = dicQDCalculationResult(qddeClassId) 'Dictionary(countitem,datae)
                ' countItem is the calculation item key. The same key later selects the mapping
                ' list inside dicQDDEResult for a matched rule.
                For Each countItem As String In dicOneTypeClass.Keys 'countItem:j1~jn
                    Dim lisDataResult As List(Of DataResluts) = dicOneTypeClass(countItem) 'ItemData 遍历的是计算项目的CompItem
                    If lisDataResult IsNot Nothing Then
                        For Each objData As DataResluts In lisDataResult '遍历计算项目
                            ' Set once any rule matches. An item is reported unmatched only if
                            ' every rule of its class fails.
                            Dim iMatchedData As Boolean = False
                            Dim remarkContent As String = objData.remark   '某一条数据的备注，把自定义属性都拆分成字典
                            ' Built once per item and shared by all rules of the class. 楼层归属 and
                            ' 构件名称 are added first from the item's own fields, so a remark entry
                            ' with either name is ignored by the ContainsKey checks below.
                            Dim dicItemData As New Dictionary(Of String, String)
                            If Not dicItemData.ContainsKey("楼层归属") Then
                                dicItemData.Add("楼层归属", objData.floorfrom)
                            End If
                            If Not dicItemData.ContainsKey("构件名称") Then
                                dicItemData.Add("构件名称", objData.Gj_name)
                            End If
                            ' Remark holds entries like 材质∈C30∑厚度∈200. The text is split on ∑ into
                            ' segments, and each segment is split at its first ∈ into a name and a
                            ' value, giving 材质→C30 and 厚度→200. A trailing ∑ leaves an empty
                            ' segment, which is skipped.
                            If Not String.IsNullOrWhiteSpace(remarkContent) Then
                                Dim arrRemark As String() = remarkContent.Split(New Char() {"∑"c})
                                For Each strRemark As String In arrRemark
                                    If String.IsNullOrWhiteSpace(strRemark) Then
                                        Continue For
                                    End If

                                    ' The value is everything after the first ∈, so a value may
                                    ' itself contain ∈.
                                    Dim propName As String = strRemark.Substring(0, strRemark.IndexOf("∈"))
                                    Dim propValue As String = strRemark.Substring(strRemark.IndexOf("∈") + 1)
                                    ' For a repeated property name the first value is kept.
                                    If Not dicItemData.ContainsKey(propName) Then
                                        dicItemData.Add(propName, propValue)
                                    End If
                                Next
                            End If

                            '遍历判断是否符合所有规则,每条符合的规则都会记录
                            If dicItemData.Count > 0 Then
                                For Each objRule As RuleData In dicRule.Values
                                    ' Cleared before each rule so that auto-split properties found
                                    ' for one rule do not carry into the next. After the loop the
                                    ' field holds the last rule's value, while each stored copy
                                    ' keeps its own.
                                    objData.dynamicProperty = String.Empty
                                    ' ruleValue lists the rule's conditions as
                                    ' name∈operator∈value, joined by ∑. For example,
                                    ' 构件名称∈包含∈墙/柱∑楼层归属∈等于∈1~3 has two conditions, and the item
                                    ' must pass both.
                                    Dim arrRuleValue As String() = objRule.ruleValue.Split(New Char() {"∑"c}) '把自定义属性值分离出来 arrRulevalue 是 自定义属性(规则)∑自定义属性(规则)∑自定义属性(规则)
                                    ' Starts True. A failing condition sets it False and leaves
                                    ' the condition loop with Exit For; a passing condition uses
                                    ' Continue For to move on to the next one.
                                    Dim isMatched As Boolean = True                                                '假设匹配
                                    Dim dicCharacterValue As New Dictionary(Of String, RuleValue)
                                    If arrRuleValue IsNot Nothing AndAlso arrRuleValue.Length > 0 Then                      '如果有属性
                                        ' Collects the names of conditions whose value is 自动分量.
                                        ' These are not tested against the item; they drive the
                                        ' Water-mode step after the loop.
                                        Dim lisDynamicProperty As New List(Of String)
                                        For Each _ruleValue As String In arrRuleValue 'ruleValue 是 自定义属性(规则)
                                            Dim arrSingleRuleValue As String() = _ruleValue.Split(New Char() {"∈"c})
                                            ' A segment that does not split into exactly three
                                            ' parts, such as the empty one after a trailing ∑, is
                                            ' ignored and neither passes nor fails the rule.
                                            If arrSingleRuleValue.Length <> 3 Then
                                            Else
                                                Dim propName As String = arrSingleRuleValue(0)      '属性名称
                                                Dim calculation As String = arrSingleRuleValue(1)   '包含等于 小于大于
                                                Dim propValue As String = arrSingleRuleValue(2)     '自定义属性的值 (楼层类型,自动分量,计算公式)
                                                '替换中文分号
                                                If propValue IsNot Nothing Then
                                                    ' After this replacement, both the full-width ； and
                                                    ' the ASCII ; act as the AND separator in compound
                                                    ' values.
                                                    propValue = propValue.Replace("；", ";")
                                                End If

                                                ' Only the first 自动分量 condition for a given name is
                                                ' taken here. A second one with the same name falls
                                                ' through and is tested as an ordinary condition.
                                                If propValue = "自动分量" AndAlso Not lisDynamicProperty.Contains(propName) Then
                                                    lisDynamicProperty.Add(propName)
                                                    Continue For
                                                End If
                                                ' A condition naming a property the item lacks fails
                                                ' the whole rule. This is checked before the
                                                ' operator, so even 不等于 and 不包含 fail on a missing
                                                ' property.
                                                If Not dicItemData.ContainsKey(propName) Then       '属性名没有匹配到且不是自动分量
                                                    isMatched = False
                                                    Exit For
                                                Else
                                                    ' propValueData is the item's own value for the
                                                    ' property the condition names.
                                                    Dim propValueData As String = dicItemData(propName)
                                                    ' For 楼层归属 the operator part is not consulted; only
                                                    ' the value decides, as a keyword below, a floor
                                                    ' number, or a list or range of floors.
                                                    If propName = "楼层归属" Then               '如果是楼层归属
                                                        '1.自定义属性值是文字
                                                        Select Case propValue
                                                            ' 全部 accepts every floor, numeric or not.
                                                            Case "全部"
                                                                Continue For
                                                            ' Only floor 1 passes; a non-numeric floor fails.
                                                            Case "首层"
                                                                If Not IsNumeric(propValueData) OrElse CDbl(propValueData) <> 1 Then
                                                                    isMatched = False
                                                                    Exit For
                                                                End If
                                                            ' 非首层 fails only a numeric floor equal to 1; a
                                                            ' non-numeric floor passes this case.
                                                            Case "非首层"
                                                                If Not IsDBNull(propValueData) Then
                                                                    If IsNumeric(propValueData) AndAlso CDbl(propValueData) = 1 Then
                                                                        isMatched = False
                                                                        Exit For
                                                                    End If
                                                                Else
                                                                    isMatched = False
                                                                    Exit For
                                                                End If
                                                            ' 地上 requires a numeric floor of 0 or more after
                                                            ' CInt rounding. So 0 counts as above ground, -0.4
                                                            ' rounds to 0 and passes, and a non-numeric floor
                                                            ' fails.
                                                            Case "地上"
                                                                If Not IsDBNull(propValueData) AndAlso IsNumeric(propValueData) Then
                                                                    If CInt(propValueData) < 0 Then
                                                                        isMatched = False
                                                                        Exit For
                                                                    End If
                                                                Else
                                                                    isMatched = False
                                                                    Exit For
                                                                End If
                                                            ' 地下 mirrors 地上: a numeric floor of 0 or less
                                                            ' passes, so floor 0 matches both 地上 and 地下.
                                                            Case "地下"
                                                                If Not IsDBNull(propValueData) AndAlso IsNumeric(propValueData) Then
                                                                    If CInt(propValueData) > 0 Then
                                                                        isMatched = False
                                                                        Exit For
                                                                    End If
                                                                Else
                                                                    isMatched = False
                                                                    Exit For
                                                                End If
                                                            Case Else
                                                                '2.自定义属性值是数字
                                                                If IsDBNull(propValue) Then '如果自定义属性值为空(未设置自定义属性值)
                                                                    isMatched = False
                                                                    Exit For
                                                                End If

                                                                ' A plain number is compared after CInt on both
                                                                ' sides. CInt rounds to the nearest integer and
                                                                ' sends halves to the even neighbour, so a rule
                                                                ' value of 2.5 matches floor 2.
                                                                If IsNumeric(propValue) Then    '如果是楼层数字  可以是1/2/3/4 1~3/5~8
                                                                    If CInt(propValueData) <> CInt(propValue) Then  'propValueData是当前构件的楼层属性值 propValue是自定义的值  如果不相等则匹配失败
                                                                        isMatched = False
                                                                        Exit For
                                                                    End If
                                                                ElseIf propValue.Contains("/") OrElse propValue.Contains("~") Then
                                                                    ' True means no listed floor has been found yet. A
                                                                    ' hit sets it False and stops the scan; if it is
                                                                    ' still True after the loop, the rule fails.
                                                                    Dim isInFloors = True
                                                                    Dim strProps = propValue.Split(New Char() {"/"c})
                                                                    For Each strProp As String In strProps
                                                                        ' Terms are tried in order, and the scan stops at
                                                                        ' the first one that contains the item's floor.
                                                                        If Not IsDBNull(strProp) AndAlso IsNumeric(strProp) Then
                                                                            '1/4
                                                                            If CInt(propValueData) = CInt(strProp) Then ' 1/4>>1
                                                                                isInFloors = False
                                                                                Exit For
                                                                            Else
                                                                                Continue For
                                                                            End If
                                                                        ElseIf strProp.Contains("~") Then
                                                                            '5~10
                                                                            Dim arr = strProp.Split(New Char() {"~"c})
                                                                            ' Both ends of a~b are converted with CInt after
                                                                            ' splitting on ~.
                                                                            Dim min As Integer = CInt(arr(0))
                                                                            Dim max As Integer = CInt(arr(1))

                                                                            ' If a is larger than b the loop body never runs, so
                                                                            ' such a range matches no floor.
                                                                            For i As Integer = min To max  '4~6>>5
                                                                                If CInt(propValueData) = i Then
                                                                                    isInFloors = False
                                                                                    Exit For
                                                                                Else
                                                                                    Continue For
                                                                                End If
                                                                            Next
                                                                            ' A hit inside a range ends the outer scan over the
                                                                            ' / terms as well.
                                                                            If Not isInFloors Then  '已经匹配到楼层，就立即跳出，没必要再判断了
                                                                                Exit For
                                                                            End If
                                                                            Continue For
                                                                        End If
                                                                    Next
                                                                    If isInFloors Then
                                                                        isMatched = False
                                                                        Exit For
                                                                    End If
                                                                Else
                                                                    ' A floor value that is neither a keyword, a number
                                                                    ' nor a list fails the rule.
                                                                    isMatched = False
                                                                    Exit For
                                                                End If
                                                        End Select
                                                    Else    '如果不是楼层归属  那就是自定义属性一般的文字啊,数字之类的
                                                        ' All other properties compare the item's value with
                                                        ' the rule's value using the operator. Each case
                                                        ' either fails the rule with Exit For or passes with
                                                        ' Continue For.
                                                        Select Case calculation
                                                            Case "包含"
                                                                '检查属性值是否有意义
                                                                If propValueData = "" Then
                                                                    ' An empty item value fails 包含 outright.
                                                                    isMatched = False
                                                                    Exit For
                                                                End If
                                                                ' Compound values are read left to right with no
                                                                ' precedence. The first term sets the result, and
                                                                ' each later term is joined by the separator before
                                                                ' it, / as OR and ; as AND. For 墙/柱;砖 against 砖墙: 墙
                                                                ' gives True, OR 柱 keeps True, and AND 砖 gives True,
                                                                ' so the rule passes.
                                                                If propValue.Contains(";") OrElse propValue.Contains("/") Then
                                                                    '存在包含符号,那么就会有一种可能,所以只要匹配到一个是符合的构件类型,构件名称,构件类型就算匹配上
                                                                    Dim IsContains As Boolean = False
                                                                    ' lastState holds the separator seen before the term
                                                                    ' being collected, and is empty for the first term.
                                                                    ' s accumulates the term's characters.
                                                                    Dim lastState As String = ""
                                                                    Dim s As String = ""
                                                                    For i As Integer = 0 To propValue.Length - 1
                                                                        Dim strchar As String = propValue(i)
                                                                        ' A separator closes the term in s. The term is
                                                                        ' combined using the previous separator, and the new
                                                                        ' separator is then remembered for the next term.
                                                                        If strchar = "/" OrElse strchar = ";" Then
                                                                            If lastState = "" Then '上一个单词是前一个
                                                                                IsContains = propValueData.Contains(s)
                                                                            ElseIf lastState = "/" Then '上一个单词是包含、或者
                                                                                IsContains = IsContains OrElse propValueData.Contains(s)
                                                                            ElseIf lastState = ";" Then '上一个是并且 
                                                                                IsContains = IsContains AndAlso propValueData.Contains(s)
                                                                            End If
                                                                            lastState = strchar
                                                                            s = ""
                                                                        Else
                                                                            ' Characters are appended one at a time, so spaces
                                                                            ' stay part of the term.
                                                                            s = s + strchar
                                                                        End If
                                                                    Next
                                                                    ' The last term has no separator after it, so it is
                                                                    ' combined here once the loop ends.
                                                                    If lastState = "" Then '上一个单词是前一个
                                                                        IsContains = propValueData.Contains(s)
                                                                    ElseIf lastState = "/" Then '上一个单词是包含、或者
                                                                        IsContains = IsContains OrElse propValueData.Contains(s)
                                                                    ElseIf lastState = ";" Then '上一个是并且 
                                                                        IsContains = IsContains AndAlso propValueData.Contains(s)
                                                                    End If
                                                                    ' A compound that folds to False fails the rule.
                                                                    If IsContains = False Then
                                                                        isMatched = False
                                                                        Exit For
                                                                    End If
                                                                Else
                                                                    ' With a single value, the item value must contain
                                                                    ' it as a substring, so 墙 matches both 砖墙 and 内墙.
                                                                    If propValueData.Contains(propValue) = False Then
                                                                        isMatched = False
                                                                        Exit For
                                                                    End If
                                                                End If
                                                                ' Reached only when the test passed, moving on to
                                                                ' the rule's next condition.
                                                                Continue For
                                                            ' 不包含 also fails on an empty item value, so it is
                                                            ' not the plain opposite of 包含.
                                                            Case "不包含"
                                                                If propValueData = "" Then
                                                                    isMatched = False
                                                                    Exit For
                                                                End If
                                                                If propValue.Contains(";") OrElse propValue.Contains("/") Then
                                                                    '存在包含符号,那么就会有一种可能,不满足该字符串中的一条,则构件类型,构件名称,构件类型便不满足
                                                                    Dim IsContains As Boolean = True
                                                                    Dim lastState As String = ""
                                                                    Dim s As String = ""
                                                                    For i As Integer = 0 To propValue.Length - 1
                                                                        Dim ch As String = propValue(i)
                                                                        If ch = "/" OrElse ch = ";" Then
                                                                            If lastState = "" Then
                                                                                ' Each term is negated before joining. 钢/铝 against
                                                                                ' 钢板 gives not-钢 False OR not-铝 True and passes,
                                                                                ' while 钢;铝 needs the value to lack both.
                                                                                IsContains = Not propValueData.Contains(s)
                                                                            ElseIf lastState = "/" Then
                                                                                IsContains = IsContains OrElse Not propValueData.Contains(s)
                                                                            ElseIf lastState = ";" Then
                                                                                IsContains = IsContains AndAlso Not propValueData.Contains(s)
                                                                            End If
                                                                            lastState = ch
                                                                            s = ""
                                                                        Else
                                                                            s = s + ch
                                                                        End If
                                                                    Next
                                                                    If lastState = "" Then
                                                                        IsContains = Not propValueData.Contains(s)
                                                                    ElseIf lastState = "/" Then
                                                                        IsContains = IsContains OrElse Not propValueData.Contains(s)
                                                                    ElseIf lastState = ";" Then
                                                                        IsContains = IsContains AndAlso Not propValueData.Contains(s)
                                                                    End If
                                                                    If IsContains = False Then
                                                                        isMatched = False
                                                                        Exit For
                                                                    End If
                                                                Else
                                                                    ' With a single value, the rule fails when the item
                                                                    ' value contains it anywhere.
                                                                    If propValueData.Contains(propValue) Then
                                                                        isMatched = False
                                                                        Exit For
                                                                    End If
                                                                End If
                                                                Continue For
                                                            ' Exact equality passes at once, so a compound value
                                                            ' that equals the item text character for character
                                                            ' passes without being split.
                                                            Case "=", "等于"
                                                                If propValue = propValueData Then
                                                                    Continue For
                                                                End If
                                                                ' Compound equality uses the same left-to-right
                                                                ' fold: C30/C35 against C35 gives False OR True and
                                                                ' passes.
                                                                If propValue.Contains(";") OrElse propValue.Contains("/") Then
                                                                    Dim IsEqual As Boolean = False
                                                                    Dim lastState As String = ""
                                                                    Dim s As String = ""
                                                                    For i As Integer = 0 To propValue.Length - 1
                                                                        Dim strchar As String = propValue(i)
                                                                        If strchar = "/" OrElse strchar = ";" Then
                                                                            If lastState = "" Then
                                                                                IsEqual = propValueData = s
                                                                            ElseIf lastState = "/" Then
                                                                                IsEqual = IsEqual OrElse propValueData = s
                                                                            ElseIf lastState = ";" Then
                                                                                IsEqual = IsEqual AndAlso propValueData = s
                                                                            End If
                                                                            lastState = strchar
                                                                            s = ""
                                                                        Else
                                                                            s = s + strchar
                                                                        End If
                                                                    Next
                                                                    If lastState = "" Then
                                                                        IsEqual = propValueData = s
                                                                    ElseIf lastState = "/" Then
                                                                        IsEqual = IsEqual OrElse propValueData = s
                                                                    ElseIf lastState = ";" Then
                                                                        IsEqual = IsEqual AndAlso propValueData = s
                                                                    End If
                                                                    If IsEqual = False Then
                                                                        isMatched = False
                                                                        Exit For
                                                                    End If
                                                                Else
                                                                    ' A single value that differs from the item value
                                                                    ' fails; equality has no partial match.
                                                                    isMatched = False
                                                                    Exit For
                                                                End If
                                                                Continue For
                                                            ' The numeric operators need a non-empty numeric
                                                            ' item value, otherwise the rule fails. Both sides
                                                            ' are compared as Double.
                                                            Case "<", "小于"
                                                                If propValueData <> "" AndAlso IsNumeric(propValueData) Then
                                                                    If IsNumeric(propValue) Then
                                                                        ' The item fails when it is not strictly below the
                                                                        ' rule value: with a rule value of 10, item 10 fails
                                                                        ' and 9.5 passes.
                                                                        If CDbl(propValueData) >= CDbl(propValue) Then
                                                                            isMatched = False
                                                                            Exit For
                                                                        End If
                                                                    Else
                                                                        ' A non-numeric rule value is accepted only as a
                                                                        ' compound of numbers, folded as for 包含. For
                                                                        ' example, < 10/20 against 15 gives False OR True
                                                                        ' and passes.
                                                                        If propValue.Contains(";") OrElse propValue.Contains("/") Then
                                                                            Dim IsLess As Boolean = False
                                                                            Dim lastState As String = ""
                                                                            Dim s As String = ""
                                                                            For i As Integer = 0 To propValue.Length - 1
                                                                                Dim strchar As String = propValue(i)
                                                                                If strchar = "/" OrElse strchar = ";" Then
                                                                                    If lastState = "" Then '上一个词是前一个
                                                                                        IsLess = CDbl(propValueData) < CDbl(s)
                                                                                    ElseIf lastState = "/" Then '上一个词包含
                                                                                        IsLess = IsLess OrElse CDbl(propValueData) < CDbl(s)
                                                                                    ElseIf lastState = ";" Then '上一个词并且
                                                                                        IsLess = IsLess AndAlso CDbl(propValueData) < CDbl(s)
                                                                                    End If
                                                                                    lastState = strchar
                                                                                    s = ""
                                                                                Else
                                                                                    s = s + strchar
                                                                                End If
                                                                            Next
                                                                            If lastState = "" Then '上一个词是前一个
                                                                                IsLess = CDbl(propValueData) < CDbl(s)
                                                                            ElseIf lastState = "/" Then '上一个词包含
                                                                                IsLess = IsLess OrElse CDbl(propValueData) < CDbl(s)
                                                                            ElseIf lastState = ";" Then '上一个词并且
                                                                                IsLess = IsLess AndAlso CDbl(propValueData) < CDbl(s)
                                                                            End If
                                                                            If IsLess = False Then
                                                                                isMatched = False
                                                                                Exit For
                                                                            End If
                                                                        Else
                                                                            ' Any other non-numeric rule value fails the rule.
                                                                            isMatched = False
                                                                            Exit For
                                                                        End If
                                                                    End If
                                                                Else
                                                                    isMatched = False
                                                                    Exit For
                                                                End If
                                                                Continue For
                                                            ' Same structure as 小于 with the test reversed: the
                                                            ' item must be strictly above the rule value, so a
                                                            ' rule value of 10 fails item 10.
                                                            Case ">", "大于"
                                                                If propValueData <> "" AndAlso IsNumeric(propValueData) Then
                                                                    If IsNumeric(propValue) Then
                                                                        If CDbl(propValueData) <= CDbl(propValue) Then
                                                                            isMatched = False
                                                                            Exit For
                                                                        End If
                                                                    Else
                                                                        If propValue.Contains(";") OrElse propValue.Contains("/") Then
                                                                            Dim IsMore As Boolean = False
                                                                            Dim lastState As String = ""
                                                                            Dim s As String = ""
                                                                            For i As Integer = 0 To propValue.Length - 1
                                                                                Dim strchar As String = propValue(i)
                                                                                If strchar = "/" OrElse strchar = ";" Then
                                                                                    If lastState = "" Then
                                                                                        IsMore = CDbl(propValueData) > CDbl(s)
                                                                                    ElseIf lastState = "/" Then
                                                                                        IsMore = IsMore OrElse CDbl(propValueData) > CDbl(s)
                                                                                    ElseIf lastState = ";" Then
                                                                                        IsMore = IsMore AndAlso CDbl(propValueData) > CDbl(s)
                                                                                    End If
                                                                                    lastState = strchar
                                                                                    s = ""
                                                                                Else
                                                                                    s = s + strchar
                                                                                End If
                                                                            Next
                                                                            If lastState = "" Then
                                                                                IsMore = CDbl(propValueData) > CDbl(s)
                                                                            ElseIf lastState = "/" Then
                                                                                IsMore = IsMore OrElse CDbl(propValueData) > CDbl(s)
                                                                            ElseIf lastState = ";" Then
                                                                                IsMore = IsMore AndAlso CDbl(propValueData) > CDbl(s)
                                                                            End If
                                                                            If IsMore = False Then
                                                                                isMatched = False
                                                                                Exit For
                                                                            End If
                                                                        Else
                                                                            isMatched = False
                                                                            Exit For
                                                                        End If
                                                                    End If
                                                                Else
                                                                    isMatched = False
                                                                    Exit For
                                                                End If
                                                                Continue For
                                                            ' Inclusive lower bound: a rule value of 10 passes
                                                            ' item 10 and fails 9.99.
                                                            Case ">=", "大于等于"
                                                                If propValueData <> "" AndAlso IsNumeric(propValueData) Then
                                                                    If IsNumeric(propValue) Then
                                                                        If CDbl(propValueData) < CDbl(propValue) Then
                                                                            isMatched = False
                                                                            Exit For
                                                                        End If
                                                                    Else
                                                                        If propValue.Contains(";") OrElse propValue.Contains("/") Then
                                                                            Dim IsMoreOrEqual As Boolean = False
                                                                            Dim lastState As String = ""
                                                                            Dim s As String = ""
                                                                            For i As Integer = 0 To propValue.Length - 1
                                                                                Dim strchar As String = propValue(i)
                                                                                If strchar = "/" OrElse strchar = ";" Then
                                                                                    If lastState = "" Then
                                                                                        IsMoreOrEqual = CDbl(propValueData) >= CDbl(s)
                                                                                    ElseIf lastState = "/" Then
                                                                                        IsMoreOrEqual = IsMoreOrEqual OrElse CDbl(propValueData) >= CDbl(s)
                                                                                    ElseIf lastState = ";" Then
                                                                                        IsMoreOrEqual = IsMoreOrEqual AndAlso CDbl(propValueData) >= CDbl(s)
                                                                                    End If
                                                                                    lastState = strchar
                                                                                    s = ""
                                                                                Else
                                                                                    s = s + strchar
                                                                                End If
                                                                            Next
                                                                            If lastState = "" Then
                                                                                IsMoreOrEqual = CDbl(propValueData) >= CDbl(s)
                                                                            ElseIf lastState = "/" Then
                                                                                IsMoreOrEqual = IsMoreOrEqual OrElse CDbl(propValueData) >= CDbl(s)
                                                                            ElseIf lastState = ";" Then
                                                                                IsMoreOrEqual = IsMoreOrEqual AndAlso CDbl(propValueData) >= CDbl(s)
                                                                            End If
                                                                            If IsMoreOrEqual = False Then
                                                                                isMatched = False
                                                                                Exit For
                                                                            End If
                                                                        Else
                                                                            isMatched = False
                                                                            Exit For
                                                                        End If
                                                                    End If
                                                                Else
                                                                    isMatched = False
                                                                    Exit For
                                                                End If
                                                                Continue For
                                                            ' Inclusive upper bound: a rule value of 10 passes
                                                            ' 10 and fails 10.01.
                                                            Case "<=", "小于等于"
                                                                If propValueData <> "" AndAlso IsNumeric(propValueData) Then
                                                                    If IsNumeric(propValue) Then
                                                                        If CDbl(propValueData) > CDbl(propValue) Then
                                                                            isMatched = False
                                                                            Exit For
                                                                        End If
                                                                    Else
                                                                        If propValue.Contains(";") OrElse propValue.Contains("/") Then
                                                                            Dim IsLessOrEqual As Boolean = False
                                                                            Dim lastState As String = ""
                                                                            Dim s As String = ""
                                                                            For i As Integer = 0 To propValue.Length - 1
                                                                                Dim strchar As String = propValue(i)
                                                                                If strchar = "/" OrElse strchar = ";" Then
                                                                                    If lastState = "" Then
                                                                                        IsLessOrEqual = CDbl(propValueData) <= CDbl(s)
                                                                                    ElseIf lastState = "/" Then
                                                                                        IsLessOrEqual = IsLessOrEqual OrElse CDbl(propValueData) <= CDbl(s)
                                                                                    ElseIf lastState = ";" Then
                                                                                        IsLessOrEqual = IsLessOrEqual AndAlso CDbl(propValueData) <= CDbl(s)
                                                                                    End If
                                                                                    lastState = strchar
                                                                                    s = ""
                                                                                Else
                                                                                    s = s + strchar
                                                                                End If
                                                                            Next
                                                                            If lastState = "" Then
                                                                                IsLessOrEqual = CDbl(propValueData) <= CDbl(s)
                                                                            ElseIf lastState = "/" Then
                                                                                IsLessOrEqual = IsLessOrEqual OrElse CDbl(propValueData) <= CDbl(s)
                                                                            ElseIf lastState = ";" Then
                                                                                IsLessOrEqual = IsLessOrEqual AndAlso CDbl(propValueData) <= CDbl(s)
                                                                            End If
                                                                            If IsLessOrEqual = False Then
                                                                                isMatched = False
                                                                                Exit For
                                                                            End If
                                                                        Else
                                                                            isMatched = False
                                                                            Exit For
                                                                        End If
                                                                    End If
                                                                Else
                                                                    isMatched = False
                                                                    Exit For
                                                                End If
                                                                Continue For
                                                            ' An empty item value fails this case, even though
                                                            ' an empty string differs from any non-empty rule
                                                            ' value.
                                                            Case "<>", "不等于"
                                                                If propValueData = "" Then   '如果构件属性==空,而自定义不等于 多个自定义条件属性则不能匹配
                                                                    isMatched = False
                                                                    Exit For
                                                                End If
                                                                ' In a compound, / passes if the item differs from
                                                                ' any term, and ; passes only if it differs from
                                                                ' every term. So C30;C35 against C40 gives True AND
                                                                ' True and passes.
                                                                If propValue.Contains(";") OrElse propValue.Contains("/") Then
                                                                    Dim IsNotEqual As Boolean = False
                                                                    Dim lastState As String = ""
                                                                    Dim s As String = ""
                                                                    For i As Integer = 0 To propValue.Length - 1
                                                                        Dim strchar As String = propValue(i)
                                                                        If strchar = "/" OrElse strchar = ";" Then
                                                                            If lastState = "" Then
                                                                                IsNotEqual = propValueData <> s
                                                                            ElseIf lastState = "/" Then
                                                                                IsNotEqual = IsNotEqual OrElse propValueData <> s
                                                                            ElseIf lastState = ";" Then
                                                                                IsNotEqual = IsNotEqual AndAlso propValueData <> s
                                                                            End If
                                                                            lastState = strchar
                                                                            s = ""
                                                                        Else
                                                                            s = s + strchar
                                                                        End If
                                                                    Next
                                                                    If lastState = "" Then
                                                                        IsNotEqual = propValueData <> s
                                                                    ElseIf lastState = "/" Then
                                                                        IsNotEqual = IsNotEqual OrElse propValueData <> s
                                                                    ElseIf lastState = ";" Then
                                                                        IsNotEqual = IsNotEqual AndAlso propValueData <> s
                                                                    End If
                                                                    If IsNotEqual = False Then
                                                                        isMatched = False
                                                                        Exit For
                                                                    End If
                                                                Else
                                                                    ' A single value fails only when the item value
                                                                    ' equals it.
                                                                    If propValueData = propValue Then
                                                                        isMatched = False
                                                                        Exit For
                                                                    End If
                                                                End If
                                                                Continue For
                                                        End Select
                                                    End If
                                                End If
                                            End If
                                        Next
                                        '有动态属性就加到构件的remark属性后面
                                        If (AutoSort And AutoMode.Water) = AutoMode.Water AndAlso isMatched Then
                                            For Each propName As String In lisDynamicProperty
                                                ' Keys are matched by substring, so a rule name 配筋
                                                ' picks up an item key 配筋1. The first such key with
                                                ' a non-empty value is appended, and the search for
                                                ' that name stops.
                                                For Each chara As String In dicItemData.Keys
                                                    '比如有数字编号的情况  这候是包含而不是等于
                                                    If chara.Contains(propName) AndAlso Not String.IsNullOrEmpty(dicItemData(chara)) Then
                                                        If Not String.IsNullOrEmpty(objData.dynamicProperty) Then
                                                            ' If dynamicProperty already mentions the name, no
                                                            ' further key is added for it.
                                                            If objData.dynamicProperty.Contains(propName) Then
                                                                Continue For
                                                            End If
                                                        End If
                                                        ' Entries use the same name∈value∑ format as remark,
                                                        ' in the order the 自动分量 conditions appear in the
                                                        ' rule.
                                                        objData.dynamicProperty += chara & "∈" & dicItemData(chara) & "∑"
                                                        Exit For
                                                    End If
                                                Next
                                            Next
                                            ' A rule made up only of 自动分量 conditions fails when
                                            ' none of them found a value on the item. If the rule
                                            ' also has ordinary conditions that passed, it still
                                            ' matches when nothing was found. The count is
                                            ' compared with the number of non-empty segments.
                                            If lisDynamicProperty.Count <> 0 AndAlso lisDynamicProperty.Count = objRule.ruleValue.Split(New Char() {"∑"c}, StringSplitOptions.RemoveEmptyEntries).Length AndAlso String.IsNullOrEmpty(objData.dynamicProperty) Then
                                                isMatched = False
                                            End If
                                        End If
                                    Else    'no propValue
                                        isMatched = False
                                    End If

                                    ' A matched rule is recorded in two places: the rule's mapping
                                    ' list for this countItem goes into dicInstanceQDDEResult, and
                                    ' a copy of the item goes into dicResult.
                                    If isMatched Then
                                        Dim ruleId As Integer = objRule.id
                                        ' A rule with no entry in dicQDDEResult, or with no list
                                        ' for this countItem, still gets the item copy below.
                                        ' SaveData skips such copies because it finds no mapping
                                        ' list for them.
                                        If dicQDDEResult.ContainsKey(ruleId) Then
                                            Dim qddeClass = dicQDDEResult(ruleId)
                                            If qddeClass.ContainsKey(countItem) Then
                                                Dim qddeResult As List(Of AutoQDDEData) = qddeClass(countItem)

                                                If dicInstanceQDDEResult.ContainsKey(ruleId) Then
                                                    dicInstance = dicInstanceQDDEResult(ruleId)
                                                Else
                                                    dicInstance = New Dictionary(Of String, List(Of AutoQDDEData))
                                                    dicInstanceQDDEResult.Add(ruleId, dicInstance)
                                                End If
                                                ' The list is stored once per rule and countItem. It
                                                ' is the same list object as in dicQDDEResult, so
                                                ' the dataBaseId values that SaveData writes land on
                                                ' those shared entries.
                                                If Not dicInstance.ContainsKey(countItem) Then
                                                    dicInstance.Add(countItem, qddeResult)
                                                End If
                                            End If

                                            ' The copy is filed under the rule id whether or not a
                                            ' mapping list was found above.
                                            If dicResult.ContainsKey(ruleId) Then
                                                lisResult = dicResult(ruleId)
                                            Else
                                                lisResult = New List(Of DataResluts)
                                                dicResult.Add(ruleId, lisResult)
                                            End If
                                            ' In Water mode, the remark stored with the match
                                            ' becomes the auto-split string found for this rule,
                                            ' such as 配筋1∈A∑. This replaces the remark on objData
                                            ' itself as well as on the copy.
                                            If (AutoSort And AutoMode.Water) = AutoMode.Water Then
                                                objData.remark = objData.dynamicProperty
                                            End If
                                            ' A copy is needed because objData is reused across
                                            ' rules: its dynamicProperty is reset and rebuilt for
                                            ' each rule, and its remark may be replaced. Without
                                            ' the copy, every stored match would show the last
                                            ' rule's values.
                                            lisResult.Add(CopyDataResluts(objData))
                                            If iMatchedData = False Then
                                                iMatchedData = True
                                            End If
                                        End If
                                    Else
                                        '此构件没有匹配到
                                    End If
                                Next
                            End If

                            ' Unmatched items are the original objects, not copies, marked with
                            ' matched = False; unmatchedData and objData refer to the same object.
                            If iMatchedData = False Then
                                Dim unmatchedData As DataResluts = objData
                                objData.matched = False
                                lisUnmatchedResult.Add(unmatchedData)
                            End If
                        Next '遍历计算项目
                    End If
                Next
            Else
                '没有匹配规则的类型,全部计算项目作为未匹配
                Dim dicNoRuleClass As Dictionary(Of String, List(Of DataResluts)) = dicQDCalculationResult(qddeClassId)
                ' A class with no rules has all of its items marked unmatched, in countItem order.
                ' The matched = False flag is what GetUnMatchedResult and FillUnMatchedDatatable
                ' filter on.
                For Each lisNoRuleData As List(Of DataResluts) In dicNoRuleClass.Values
                    For Each objNoRuleData As DataResluts In lisNoRuleData
                        Dim unmatchedData As DataResluts = objNoRuleData
                        unmatchedData.matched = False
                        lisUnmatchedResult.Add(unmatchedData)
                    Next
                Next
            End If
        Next

        ' SaveData runs only if some rule matched and found a mapping list; matched items without
        ' any mapping produce no rows.
        If dicInstanceQDDEResult.Count > 0 AndAlso dicResult.Count > 0 Then
            SaveData(mode, AutoSort, dicInstanceQDDEResult, dicResult, qddeId, resultId)
        End If

    End Sub

    ''' <summary>
    ''' Builds a new DataResluts from every field of dr through its constructor, so the argument
    ''' order must match that constructor's parameter order. dynamicProperty is cloned, which needs
    ''' a value; ApplyByMode sets it to String.Empty before every rule test, so it is not Nothing
    ''' here.
    ''' </summary>
    Private Function CopyDataResluts(ByVal dr As DataResluts) As DataResluts
        Dim m As New DataResluts(dr.addstr, dr.fbid, dr.fb_name, dr.itemid, dr.Gj_id, dr.qd_no, dr.qd_na, dr.dw, dr.parent_no, dr.parent_id, dr.Parent_name, dr.floorfrom, dr.floorto, dr.papername, dr.Gj_name, dr.position, dr.formula, dr.result, dr.countitem, dr.cptclass, dr.pro, dr.fb_orderid, dr.qd_orderid, dr.qdde_orderid, dr.de_orderid, dr.ps_orderid, dr.value, dr.value_orderid, dr.is_cs, dr.fno, dr.fid, dr.pfid, dr.remark, dr.TQD, dr.calcRule, dr.matched, dr.caption, dr.userSort, CStr(dr.dynamicProperty.Clone), dr.gj_guid, dr.projectName, dr.individualName)
        Return m
    End Function

    ''' <summary>
    ''' 插入数据到数据库
    ''' </summary>
    ''' <param name="mode">模式清单定额</param>
    ''' <param name="isAutoSort">是否自动添加标题</param>
    ''' <param name="dicInstanceQDDEResult">清单定额构件实例对象</param>
    ''' <param name="dicCalcResult">计算结果</param>
    ''' <param name="qddeId">清单定额表ID</param>
    ''' <param name="resultId">计算结果表ID</param>
    ''' <remarks></remarks>
    Private Sub SaveData(ByVal mode As String, ByVal isAutoSort As AutoMode, ByVal dicInstanceQDDEResult As Dictionary(Of Integer, Dictionary(Of String, List(Of AutoQDDEData))), ByVal dicCalcResult As Dictionary(Of Integer, List(Of DataResluts)), ByRef qddeId As Integer, ByRef resultId As Integer)

        ' There is nothing to write when either input is empty, and the counters are then left
        ' unchanged.
        If dicInstanceQDDEResult Is Nothing OrElse dicInstanceQDDEResult.Count = 0 OrElse dicCalcResult Is Nothing OrElse dicCalcResult.Count = 0 Then
            Return
        End If
        Dim dicQDDEResult As Dictionary(Of String, List(Of AutoQDDEData)) = Nothing
        '定义insert语句
        Dim strSql As String = ""
        ' Hash codes of entries already inserted during this call. An entry reached again through
        ' another item or rule is inserted into pub_cpt_item_detail_auto only once, and later
        ' result rows reuse the dataBaseId it got then. The list is local, so each pass starts
        ' with it empty.
        Dim lisQDDEId As New List(Of Integer)
        For Each ruleId As Integer In dicInstanceQDDEResult.Keys
            '取得定额ID
            dicQDDEResult = dicInstanceQDDEResult(ruleId)
            If dicQDDEResult Is Nothing OrElse dicQDDEResult.Count = 0 Then
                Continue For
            End If
            If Not dicCalcResult.ContainsKey(ruleId) Then
                Continue For
            End If
            Dim lisCalcResult As List(Of DataResluts) = dicCalcResult(ruleId)
            If lisCalcResult Is Nothing OrElse lisCalcResult.Count = 0 Then
                Continue For
            End If

            '遍历计算匹配结果,按照构造的虚拟构件去遍历
            For Each objCalc As DataResluts In lisCalcResult
                Dim qddeData As List(Of AutoQDDEData)
                '取得定额依据
                If dicQDDEResult.ContainsKey(objCalc.countitem) Then
                    '取到计算类型对应的具体定额数据
                    qddeData = dicQDDEResult(objCalc.countitem)
                    ' Saved before the entry loop because Auto mode rewrites objCalc.remark for
                    ' each entry. Restoring from this copy means each entry's remark is built from
                    ' the item's stored remark, not from the previous entry's output.
                    Dim originalRemark As String = objCalc.remark

                    For Each eleQddeData As AutoQDDEData In qddeData
                        ' A mapping list mixes 清单 and 定额 entries; only those of the current pass's
                        ' mode are written.
                        If eleQddeData.prop <> mode Then '即只匹配清单或者定额的一种
                            Continue For
                        End If
                        ' Besides countitem, the entry's addstr must equal the item's addstr. An
                        ' item matched by several rules gets rows under every matching entry of
                        ' each rule.
                        If objCalc.countitem = eleQddeData.countitem AndAlso objCalc.addstr = eleQddeData.addstr Then '一个构件选择了多个规则,那么匹配到的定额我们都给他
                            If Not lisQDDEId.Contains(eleQddeData.GetHashCode) Then
                                ' The id is written onto the entry object so that result rows for
                                ' this item and later items can reference it.
                                eleQddeData.dataBaseId = qddeId
                                '添加到插入清单定额依据表pub_cpt_item_detail_auto
                                strSql = "insert into pub_cpt_item_detail_auto values(?,?,?,?,?,?,?,?,?,?,?,?)"
                                g_db.SqlParameters.Clear()
                                g_db.SqlParameters.Add(eleQddeData.dataBaseId, Nothing, Nothing, Nothing)
                                g_db.SqlParameters.Add(ruleId, Nothing, Nothing, Nothing)
                                g_db.SqlParameters.Add(eleQddeData.GetPrentId, Nothing, Nothing, Nothing)
                                g_db.SqlParameters.Add(eleQddeData.qd_no, Nothing, Nothing, Nothing)
                                g_db.SqlParameters.Add(eleQddeData.qd_name, Nothing, Nothing, Nothing)
                                g_db.SqlParameters.Add(eleQddeData.qd_dw, Nothing, Nothing, Nothing)
                                g_db.SqlParameters.Add(eleQddeData.countitem, Nothing, Nothing, Nothing)
                                g_db.SqlParameters.Add(eleQddeData.prop, Nothing, Nothing, Nothing)
                                g_db.SqlParameters.Add(eleQddeData.addstr, Nothing, Nothing, Nothing)
                                g_db.SqlParameters.Add(eleQddeData.calcrule, Nothing, Nothing, Nothing)
                                g_db.SqlParameters.Add(eleQddeData.express, Nothing, Nothing, Nothing)
                                g_db.SqlParameters.Add(qddeId, Nothing, Nothing, Nothing)
                                ' Incremented only after being added as the last parameter, so the
                                ' first and last columns of the row hold the same value.
                                qddeId = qddeId + 1
                                lisQDDEId.Add(eleQddeData.GetHashCode)
                                '执行插入启动
                                If Not g_db.ExecSQLPara(strSql, True, "", CommandType.Text) Then

                                End If
                            End If

                            '添加到计算结果表ins_compute_result_auto
                            strSql = "insert into ins_compute_result_auto values(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"

                            '如果存在自定属性动态加载到备注后面则替换掉备注的属性
                            If (isAutoSort And AutoMode.Auto) = AutoMode.Auto Then
                                ' In Auto mode the remark is reset, then rebuilt by ReplaceRemark
                                ' from the feature table rows for this entry's qd_no.
                                ' ReplaceRemark writes the new text back into objCalc.
                                objCalc.remark = originalRemark
                                ReplaceRemark(eleQddeData.qd_no, objCalc, "sys_qd_xmtz2_tj")
                            End If
                            g_db.SqlParameters.Clear()
                            ' Twenty positional parameters. The second is the entry's dataBaseId,
                            ' which links the result row to its pub_cpt_item_detail_auto row;
                            ' floorfrom and floorto are converted with CInt.
                            g_db.SqlParameters.Add(resultId, Nothing, Nothing, Nothing)
                            g_db.SqlParameters.Add(eleQddeData.dataBaseId, Nothing, Nothing, Nothing)
                            g_db.SqlParameters.Add(CInt(objCalc.floorfrom), Nothing, Nothing, Nothing)
                            g_db.SqlParameters.Add(CInt(objCalc.floorto), Nothing, Nothing, Nothing)
                            g_db.SqlParameters.Add(objCalc.papername, Nothing, Nothing, Nothing)
                            g_db.SqlParameters.Add(objCalc.cptclass, Nothing, Nothing, Nothing)
                            g_db.SqlParameters.Add(objCalc.fno, Nothing, Nothing, Nothing)
                            g_db.SqlParameters.Add(objCalc.fid, Nothing, Nothing, Nothing)
                            g_db.SqlParameters.Add(objCalc.Gj_name, Nothing, Nothing, Nothing)
                            g_db.SqlParameters.Add(objCalc.position, Nothing, Nothing, Nothing)
                            g_db.SqlParameters.Add(objCalc.formula, Nothing, Nothing, Nothing)
                            g_db.SqlParameters.Add(objCalc.result, Nothing, Nothing, Nothing)
                            g_db.SqlParameters.Add(objCalc.pfid, Nothing, Nothing, Nothing)
                            g_db.SqlParameters.Add(objCalc.ps_orderid, Nothing, Nothing, Nothing)
                            g_db.SqlParameters.Add(objCalc.remark, Nothing, Nothing, Nothing)
                            g_db.SqlParameters.Add(objCalc.TQD, Nothing, Nothing, Nothing)
                            g_db.SqlParameters.Add(objCalc.caption, Nothing, Nothing, Nothing)
                            g_db.SqlParameters.Add(objCalc.gj_guid, Nothing, Nothing, Nothing)
                            g_db.SqlParameters.Add(objCalc.individualName, Nothing, Nothing, Nothing)
                            g_db.SqlParameters.Add(objCalc.projectName, Nothing, Nothing, Nothing)
                            If Not g_db.ExecSQLPara(strSql, True, "", CommandType.Text) Then

                            End If
                            ' One result row is written per item and matching entry, so an item
                            ' matching two entries advances resultId by 2.
                            resultId = resultId + 1
                        End If
                    Next
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' 重构未匹配结果
    ''' </summary>
    ''' <param name="dicQDDECalculationResult">按照第一层的类型分类的归结那里得到的的结果</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetUnMatchedResult(dicQDDECalculationResult As Dictionary(Of Integer, Dictionary(Of String, List(Of DataResluts)))) _
    As Dictionary(Of Integer, Dictionary(Of String, List(Of DataResluts)))
        ' Empty or missing input gives Nothing rather than an empty dictionary.
        If dicQDDECalculationResult Is Nothing OrElse dicQDDECalculationResult.Count = 0 Then
            Return Nothing
        End If
        ' Copies the class and countItem structure, keeping only items with matched = False. Every
        ' class and countItem key is carried over, even when its list ends up empty.
        Dim dicQDDECalculationResultRebuild As Dictionary(Of Integer, Dictionary(Of String, List(Of DataResluts))) =
           New Dictionary(Of Integer, Dictionary(Of String, List(Of DataResluts)))

        Dim dicOneTypeClass As Dictionary(Of String, List(Of DataResluts)) = Nothing
        Dim lisOneItemData As List(Of DataResluts) = Nothing

        For Each qddeClassId As Integer In dicQDDECalculationResult.Keys
            If dicQDDECalculationResultRebuild.ContainsKey(qddeClassId) Then
                dicOneTypeClass = dicQDDECalculationResultRebuild(qddeClassId)
            Else
                dicOneTypeClass = New Dictionary(Of String, List(Of DataResluts))
                dicQDDECalculationResultRebuild.Add(qddeClassId, dicOneTypeClass)
            End If
            For Each countItem As String In dicQDDECalculationResult(qddeClassId).Keys
                If dicOneTypeClass.ContainsKey(countItem) Then
                    lisOneItemData = dicOneTypeClass(countItem)
                Else
                    lisOneItemData = New List(Of DataResluts)
                    dicOneTypeClass.Add(countItem, lisOneItemData)
                End If

                ' Items are added by reference, so later changes to them show up in both
                ' dictionaries.
                For Each objResult As DataResluts In dicQDDECalculationResult(qddeClassId)(countItem)
                    If objResult.matched = False Then
                        lisOneItemData.Add(objResult)
                    End If
                Next
            Next
        Next

        Return dicQDDECalculationResultRebuild
    End Function

    ''' <summary>
    ''' 把未匹配的结果填充到datatable返回给客户端展示
    ''' </summary>
    ''' <param name="dicQDDECalculationResult"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FillUnMatchedDatatable(dicQDDECalculationResult As Dictionary(Of Integer, List(Of DataResluts))) As DataTable
        ' Returns Nothing on empty input, and also when pub_cpt_class cannot be read or has no
        ' rows.
        If dicQDDECalculationResult Is Nothing OrElse dicQDDECalculationResult.Count = 0 Then
            Return Nothing
        End If
        '定义结果集
        Dim dt As New DataTable
        Dim dc As New DataColumn

        ' Nine columns added by name only, which makes them String columns, so the values added
        ' below are stored as text.
        dt.Columns.Add("序号")
        dt.Columns.Add("构件类型")
        dt.Columns.Add("构件ID")
        dt.Columns.Add("所属楼层号")
        dt.Columns.Add("构件名称")
        dt.Columns.Add("构件位置")
        dt.Columns.Add("表达式")
        dt.Columns.Add("计算结果")
        dt.Columns.Add("构件特征内容")

        '定义查询sql语句
        Dim sql As String = "select id,typename from pub_cpt_class"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "") OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
            Return Nothing
        End If
        '从每个项目中取出不同的构件类型
        Dim dicBuildType As New Dictionary(Of Integer, String)

        ' Rows with a NULL id are skipped, and for a repeated id the first typename is kept.
        For Each dr As DataRow In ds.Tables(0).Rows
            If IsDBNull(dr("id")) Then
                '脏数据,错误
            Else
                If Not dicBuildType.ContainsKey(CInt(dr("id"))) Then
                    dicBuildType.Add(CInt(dr("id")), CStr(dr("typename")))
                End If
            End If

        Next

        '填充datatable
        Dim lisOneTypeCalculation As List(Of DataResluts) = Nothing
        ' Row numbers start at 1 and count only the rows actually added.
        Dim index As Integer = 1
        For Each calculationEleType As Integer In dicQDDECalculationResult.Keys
            ' Classes not found in pub_cpt_class are left out of the table.
            If Not dicBuildType.ContainsKey(calculationEleType) Then

            Else
                Dim strBuildType As String = dicBuildType(calculationEleType)
                lisOneTypeCalculation = dicQDDECalculationResult(calculationEleType)
                If Not lisOneTypeCalculation Is Nothing AndAlso lisOneTypeCalculation.Count > 0 Then
                    For Each objResult As DataResluts In lisOneTypeCalculation
                        ' Matched items are skipped here as well, so the input lists may hold both
                        ' kinds.
                        If objResult.matched Then
                            Continue For
                        End If
                        ' 所属楼层号 takes floorfrom, and 构件特征内容 takes the remark as it currently
                        ' stands.
                        dt.Rows.Add(New Object() {index, strBuildType, objResult.Gj_id, objResult.floorfrom, objResult.Gj_name, objResult.position, objResult.formula, objResult.result, objResult.remark})
                        index = index + 1
                    Next
                End If
            End If
        Next
        Return dt
    End Function

    ''' <summary>
    ''' 遍历判断构件属性动态属性替换构件属性,主要是替换备注的内容
    ''' </summary>
    ''' <param name="qd_no"></param>
    ''' <param name="elementData"></param>
    ''' <param name="tzTableName">项目特征表名</param>
    ''' <remarks></remarks>
    Private Sub ReplaceRemark(qd_no As String, ByRef elementData As DataResluts, tzTableName As String)
        ' dic collects the features that make up the new remark; dicItemData holds the item's own
        ' property values, used for checked features.
        Dim dic As New Dictionary(Of String, String)
        Dim dicItemData As New Dictionary(Of String, String)
        Dim strSql As String = ""
        Dim ds As DataSet = Nothing
        Dim remark As String = ""

        ' Parsed as in ApplyByMode but more strictly: a segment must split into exactly two parts
        ' on ∈, so a value containing ∈ is dropped. The first occurrence of a name wins.
        If elementData.remark Is Nothing OrElse String.IsNullOrEmpty(elementData.remark) Then
        Else
            Dim remarks As String() = elementData.remark.Split(New Char() {"∑"c})
            For i As Integer = 0 To remarks.Length - 1
                If remarks(i) Is Nothing OrElse String.IsNullOrEmpty(remarks(i)) Then Continue For

                Dim prop As String() = remarks(i).Split(New Char() {"∈"c})
                If Not dicItemData.ContainsKey(prop(0)) Then
                    If prop.Length = 2 Then
                        dicItemData.Add(prop(0), prop(1))
                    End If
                End If
            Next
        End If

        ' Added only if the remark lacks them, so here a remark entry named 楼层归属 or 构件名称 overrides
        ' the item field. This is the reverse of ApplyByMode, where the item fields win.
        If Not dicItemData.ContainsKey("楼层归属") Then
            dicItemData.Add("楼层归属", elementData.floorfrom)
        End If
        If Not dicItemData.ContainsKey("构件名称") Then
            dicItemData.Add("构件名称", elementData.Gj_name)
        End If

        ' The table name is formatted into the SQL text, while qd_no is bound as a parameter. The
        ' columns are read by position: 0 is the name, 1 the default content, 2 the check flag.
        strSql = String.Format("select tz_na,tz_nr,isCheck from {0} where fx_no = ?", tzTableName)
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qd_no, Nothing, Nothing, Nothing)
        ' If the query fails or finds no features, dic stays empty, and only the dynamic
        ' properties, if any, end up in the remark.
        If Not g_db.QueryInterfacePara(strSql, ds, "") OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
        Else
            For Each dr As DataRow In ds.Tables(0).Rows
                ' A checked feature takes the item's own value for that name. If the item lacks
                ' it, TryGetValue leaves Nothing, which concatenates as an empty string and gives
                ' name∈∑.
                If Not IsDBNull(dr(2)) AndAlso dr(2) = 1 Then '如果勾选了则取构件自身的属性值
                    Dim serchValue As String = ""
                    dicItemData.TryGetValue(CStr(dr(0)), serchValue)
                    dic.Add(CStr(dr(0)), serchValue)
                Else
                    ' An unchecked feature keeps its default text tz_nr, or an empty value when
                    ' that column is NULL. A name already in dic is skipped.
                    If dic.ContainsKey(CStr(dr(0))) Then Continue For
                    If dr(1) Is Nothing OrElse IsDBNull(dr(1)) Then
                        dic.Add(CStr(dr(0)), "")
                    Else
                        dic.Add(CStr(dr(0)), CStr(dr(1)))
                    End If
                End If
            Next
        End If

        ' Dynamic properties are added after the table features, and only for names the table did
        ' not supply.
        If elementData.dynamicProperty Is Nothing OrElse String.IsNullOrEmpty(elementData.dynamicProperty) Then
        Else
            Dim remarks As String() = elementData.dynamicProperty.Split(New Char() {"∑"c})
            For i As Integer = 0 To remarks.Length - 1
                If remarks(i) Is Nothing OrElse String.IsNullOrEmpty(remarks(i)) Then Continue For

                Dim prop As String() = remarks(i).Split(New Char() {"∈"c})
                If Not dic.ContainsKey(prop(0)) Then
                    If prop.Length = 2 Then
                        dic.Add(prop(0), prop(1))
                    End If
                End If
            Next
        End If

        ' Example: feature 材质 (unchecked, default C30) and feature 厚度 (checked), with remark
        ' 厚度∈200, give 材质∈C30∑厚度∈200∑. The result ends with ∑, in the same format that ApplyByMode
        ' splits.
        For Each kv As KeyValuePair(Of String, String) In dic
            remark += kv.Key + "∈" + kv.Value + "∑"
        Next
        ' Written back through the ByRef parameter, so SaveData's objCalc carries the rebuilt text
        ' into its insert.
        elementData.remark = remark
    End Sub

End Class
End Namespace
