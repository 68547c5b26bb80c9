' Matches the calculation results of model instances against configured rules and writes the
' matched bill items and their results into two automatic project tables. ApplyQDDEByZdyResult
' loads rules, default items and calculation results from the data-preparation object, empties
' both tables and hands everything to ApplyByMode. ApplyByMode tests each result's remark
' key-value pairs against each rule's conditions, collects matched results per rule id and flags
' the rest unmatched. SaveData then inserts one item row and one result row per matching pair; in
' Auto mode ReplaceRemark first rebuilds the result's remark from settings read through g_db.
' Result objects are shared and changed in place along this whole path.
Imports RaldaZa.Az3D.Base.AzData
Imports RaldaZa.Az3D.Base
Imports RaldaZa.NetExtension.Interface
Imports RaldaZa.Az3D.Base.RevitObject
''' <summary>
''' One instance keeps a single document, database and configuration, and every public call reuses
''' them, so repeated calls on one instance work against the same database. GetUnMatchedResult and
''' FillUnMatchedDatatable only read the matched flags that ApplyByMode sets, and they write nothing
''' to the database.
''' </summary>
Public Class AZAutoQDDEApplication

    ''' <summary>
    ''' All deletes and inserts of a matching run go through this database, and
    ''' FillUnMatchedDatatable reads floor names from it. Its SQLParameters collection is shared
    ''' between statements, which is why every parameterised statement in this class clears it
    ''' before adding values.
    ''' </summary>
    Dim _projDb As SdfDB
    ''' <summary>
    ''' In this class the document is used only in the constructor, as the source of the database
    ''' and as input to the data-preparation object.
    ''' </summary>
    Dim _projectDocument As ProjectDocument3D
    ''' <summary>
    ''' Built over the same database instance that _projDb holds.
    ''' </summary>
    Dim _projDBOperation As ProjDBOperation
    ''' <summary>
    ''' The configuration is not read by this class itself; it is only passed on to the
    ''' data-preparation object.
    ''' </summary>
    Dim _AzXmlConfig As AzXmlConfig3D
    ''' <summary>
    ''' Source of the three inputs of a matching run: the rules, the default items and the
    ''' calculation results. One object serves every call made on this instance.
    ''' </summary>
    Dim _autoDataPreparation As AZAutoQDDEDataPreparation
    ''' <summary>
    ''' The project database comes from the document, and the data preparation shares the same
    ''' document and configuration.
    ''' </summary>
    Public Sub New(ByVal projeDoc As ProjectDocument3D, ByVal XmlConfig As AzXmlConfig3D)
        _projectDocument = projeDoc
        ' The database reference is read from the document once, here; later calls use this stored
        ' reference rather than asking the document again.
        _projDb = projeDoc.ProjectDB
        _projDBOperation = New ProjDBOperation(_projDb)

        _AzXmlConfig = XmlConfig

        _autoDataPreparation = New AZAutoQDDEDataPreparation(_projectDocument, _AzXmlConfig)

    End Sub

    ''' <summary>
    ''' 根据自定义结果自动匹配
    ''' </summary>
    ''' <returns></returns>
    Public Function ApplyQDDEByZdyResult(ByVal lisShowChara As List(Of String), ByRef dicUnmatchedQD As Dictionary(Of String, List(Of DataResluts)), ByRef dicUnmatchedDE As Dictionary(Of String, List(Of DataResluts)), Optional AutoMode As AutoMode = AutoMode.None) As Boolean
        ' 获取规则数据
        Dim dicRuleData As Dictionary(Of Integer, Dictionary(Of Integer, RuleData)) = _autoDataPreparation.GetMatchRule()
        ' Returning here, or at the default-item check, happens before the tables are emptied, so
        ' the previous automatic rows stay in place.
        If dicRuleData Is Nothing OrElse dicRuleData.Count = 0 Then Return False
        ' 获取默认清单
        Dim dicQDDEResult As Dictionary(Of String, Dictionary(Of String, List(Of AutoQDDEData))) = _autoDataPreparation.GetDefaultQDDE()
        ' The default items arrive keyed by rule id (held as text), then by calculation prop, then
        ' as the list of items to write. Without any of them no rule could produce a row, so the
        ' run stops here, before the tables are cleared.
        If dicQDDEResult Is Nothing OrElse dicQDDEResult.Count = 0 Then Return False
        '清单调用结果
        Dim dicQDDECalculationResult As Dictionary(Of Integer, Dictionary(Of String, List(Of DataResluts))) = _autoDataPreparation.GetCalculationResult(True)

        Dim strSql As String = ""
        ' Both automatic tables are emptied before matching, so each run replaces the previous
        ' output entirely. The ids below can safely restart at 1.
        strSql = "delete from Basic_Calculation_Result_Auto "
        _projDb.ExecuteSQLCommand(strSql, True, "")
        ' The result table is emptied as well because its rows refer to item rows by number; old
        ' result rows left in place would point at unrelated items once numbering restarts.
        strSql = "delete from Basic_Calculation_Result_auto_de "
        _projDb.ExecuteSQLCommand(strSql, True, "")

        ' The same text is written directly inside SaveData as the settings kind given to
        ' ReplaceRemark; changing it here does not change that one.
        Dim strTableName As String = "tzb_cacdatazdy"

        ' Both counters are passed by reference, so after the call they hold one more than the
        ' last id written. When no pair is saved they stay at 1.
        Dim QddeId As Integer = 1
        Dim ResultId As Integer = 1
        Dim dicUnmatchedResult As Dictionary(Of String, List(Of DataResluts)) = Nothing
        ' The table name is passed as the mode and restricts which items SaveData writes.
        ApplyByMode(strTableName, dicRuleData, dicQDDECalculationResult, dicQDDEResult, QddeId, ResultId, dicUnmatchedResult, AutoMode, lisShowChara)
        ' When there are no calculation results, ApplyByMode returns before creating the
        ' dictionary. The caller then gets Nothing and the method still returns True.
        dicUnmatchedQD = dicUnmatchedResult
        ' True only says that rules and default items existed and the tables were rewritten; it
        ' does not mean that any result matched or that any row was inserted.
        Return True
    End Function

    ''' <summary>
    ''' Checks every calculation result of every instance against that instance's rules. A result
    ''' can match several rules and is then collected under each of them. Results matching no rule
    ''' are collected per instance as unmatched, and the matched pairs are saved in one pass at the
    ''' end.
    ''' </summary>
    Private Sub ApplyByMode(ByVal mode As String,
                            ByVal dicRuleData As Dictionary(Of Integer, Dictionary(Of Integer, RuleData)),
                            ByVal dicQDCalculationResult As Dictionary(Of Integer, Dictionary(Of String, List(Of DataResluts))),
                            ByVal dicQDDEResult As Dictionary(Of String, Dictionary(Of String, List(Of AutoQDDEData))),
                            ByRef qddeId As Integer, ByRef resultId As Integer, ByRef dicUnmatchedResult As Dictionary(Of String, List(Of DataResluts)),
                            ByVal AutoSort As AutoMode, ByVal lisCharacter As List(Of String))
        '规则ruleId-清单|自定义结果
        If dicRuleData Is Nothing OrElse dicRuleData.Count = 0 Then Return
        ' ApplyQDDEByZdyResult already stops on missing rules or default items, so from that
        ' caller only the calculation-result check can end this method early.
        If dicQDCalculationResult Is Nothing OrElse dicQDCalculationResult.Count = 0 Then Return
        If dicQDDEResult Is Nothing OrElse dicQDDEResult.Count = 0 Then Return

        ' Rule id, then calculation prop, then the items to write. This is the first of the two
        ' collections SaveData consumes, and a rule gets an entry here only when it has items for
        ' the prop of a result it matched.
        Dim dicAutoQDDEResult As New Dictionary(Of Integer, Dictionary(Of String, List(Of AutoQDDEData)))
        '实体ID[单方程编号,单方程属性]
        Dim dicInstanceQDDEResult As Dictionary(Of String, List(Of AutoQDDEData)) = Nothing
        ' Rule id, then every result that passed that rule, in the order they were tested.
        ' SaveData walks these lists and pairs each entry with the items stored under the same
        ' rule id.
        Dim dicCalcResult As New Dictionary(Of Integer, List(Of DataResluts))
        ' These two hold references into the dictionaries above and are reassigned per rule or per
        ' instance; adding to them adds to the list the dictionary already holds.
        Dim listCalcResult As List(Of DataResluts) = Nothing
        ' A new dictionary is created here, so the ByRef argument is replaced even when the caller
        ' passed in an existing one.
        dicUnmatchedResult = New Dictionary(Of String, List(Of DataResluts))
        Dim unmatchedResult As List(Of DataResluts) = Nothing
        '未匹配到清单的自定义结果数组
        '将计算结果存于二维字典中，第一层字典存储实体的ID，第二层存储料单定额计算结果，按不同的prop属性存储
        For Each instanceid As String In dicQDCalculationResult.Keys
            ' Every instance gets an entry in the unmatched dictionary, even when the list stays
            ' empty.
            If dicUnmatchedResult.ContainsKey(instanceid) Then
                unmatchedResult = dicUnmatchedResult(instanceid)
            Else
                unmatchedResult = New List(Of DataResluts)
                dicUnmatchedResult.Add(instanceid, unmatchedResult)
            End If
            ' An instance without rules sends all of its results to the unmatched list.
            If dicRuleData.ContainsKey(instanceid) Then
                ' The rules of this instance keyed by rule id. Every one of them is tried against
                ' every result of the instance, in the dictionary's enumeration order.
                Dim dicRuleDataById As Dictionary(Of Integer, RuleData) = dicRuleData(instanceid)
                Dim dicInstanceCalcData As Dictionary(Of String, List(Of DataResluts)) = dicQDCalculationResult(instanceid)
                ' Each prop groups the results of one calculation item. The same prop is later
                ' used as the key that selects a matching rule's items.
                For Each prop As String In dicInstanceCalcData.Keys
                    Dim listCalcResultById As List(Of DataResluts) = dicInstanceCalcData(prop)
                    ' A list that is Nothing is skipped, so its results are neither matched nor
                    ' placed in the unmatched list.
                    If listCalcResultById IsNot Nothing Then
                        ' These three record the piecedc rewrite found while testing a rule. They
                        ' are read only when that rule matches, to decide whether a copy with a
                        ' different result is saved.
                        Dim boolIsHaveUnit As Boolean = False
                        Dim strFuhaoSort As String = ""
                        Dim strBianhuaSort As String = ""
                        ' One result object is tested against all rules before the next result is
                        ' taken, so the per-rule changes made to it (dynamicProperty, remark)
                        ' happen in rule order.
                        For Each calcResult In listCalcResultById
                            ' Set as soon as any rule matches this result. It alone decides
                            ' whether the result ends up in the unmatched list after the rule
                            ' loop.
                            Dim unitResutl As Boolean = False
                            '处理重分类结果
                            Dim caclRemark As String = calcResult.remark
                            ' The result's own floor and component name are added first. Because
                            ' later duplicate keys are skipped, remark entries named fk_floor or
                            ' jjmc never override them.
                            Dim dicCalcRemark As New Dictionary(Of String, String)
                            If Not dicCalcRemark.ContainsKey("fk_floor") Then
                                dicCalcRemark.Add("fk_floor", calcResult.floorfrom)
                            End If
                            If Not dicCalcRemark.ContainsKey("jjmc") Then
                                dicCalcRemark.Add("jjmc", calcResult.Gj_name)
                            End If

                            ' Without a remark the dictionary still holds fk_floor and jjmc, so
                            ' rules on those two parameters can match a result that carries no
                            ' remark at all.
                            If Not String.IsNullOrWhiteSpace(caclRemark) Then
                                ' The remark is "key∈value∑key∈value∑". Segments without a "∈"
                                ' are skipped. The key is the text before the first "∈" and
                                ' the value is everything after it, so a value may itself contain
                                ' "∈". The first occurrence of a key wins.
                                Dim calcRemarkArr As String() = caclRemark.Split("∑")
                                ' The text is split on that single character, so the empty piece
                                ' after the trailing separator becomes the last segment and is
                                ' skipped below.
                                For Each remark As String In calcRemarkArr
                                    If String.IsNullOrWhiteSpace(remark) OrElse remark.IndexOf("∈") < 0 Then Continue For
                                    Dim key As String = remark.Substring(0, remark.IndexOf("∈"))
                                    ' For example, the segment "grade∈C30∈x" gives the key "grade"
                                    ' and the value "C30∈x".
                                    Dim value As String = remark.Substring(remark.IndexOf("∈") + 1)
                                    If Not dicCalcRemark.ContainsKey(key) Then
                                        ' Keys must equal rule parameter names exactly, including
                                        ' letter case, because the dictionary uses the default
                                        ' string comparer.
                                        dicCalcRemark.Add(key, value)
                                    End If
                                Next
                            End If

                            ' These are reset per result so that a piecedc rewrite found for one
                            ' result is not applied to the next.
                            boolIsHaveUnit = False
                            strFuhaoSort = ""
                            strBianhuaSort = ""
                            If dicCalcRemark.Count > 0 Then
                                '循环判断每个规则的ruleValue表达式
                                For Each ruleForInstance As RuleData In dicRuleDataById.Values
                                    ' This is cleared for every rule, so dynamicProperty only
                                    ' carries the features of the rule now being checked. A result
                                    ' already added under an earlier rule is the same object and
                                    ' sees this clearing.
                                    calcResult.dynamicProperty = ""
                                    ' Cleared for every rule as well as per result, so a rewrite
                                    ' remembered while testing an earlier rule that then failed
                                    ' does not carry into this rule's match.
                                    boolIsHaveUnit = False
                                    Dim arrRuleValues As String()
                                    ' A rule value is a "∑"-separated list of
                                    ' "parameter∈operator∈value" entries. All entries must pass
                                    ' for the rule to match.
                                    arrRuleValues = ruleForInstance.ruleValue.Split("∑")
                                    ' A rule matches unless some condition sets this to False. A
                                    ' rule whose entries are all skipped or all first "tz" entries
                                    ' therefore matches every result.
                                    Dim boolIsMatch As Boolean = True
                                    Dim dicTjpd As New Dictionary(Of String, RuleValue)
                                    If arrRuleValues IsNot Nothing AndAlso arrRuleValues.Length > 0 Then
                                        '这儿将计算结果做为预留属性添加至最终计算结果字典
                                        Dim lisShowChara As New List(Of String)
                                        ' ShanXi mode starts the display list with the caller's
                                        ' characteristics, on a fresh list per rule, so "tz"
                                        ' entries of one rule do not carry over to the next.
                                        If (AutoSort And AutoMode.ShanXi) = AutoMode.ShanXi Then
                                            If lisCharacter IsNot Nothing Then
                                                ' ToArray copies the caller's list, so the "tz"
                                                ' features added for a rule never change
                                                ' lisCharacter itself.
                                                lisShowChara.AddRange(lisCharacter.ToArray)
                                            End If
                                        End If
                                        ' Entries are tested in their written order and the first
                                        ' failing one ends the rule for this result, so later
                                        ' entries, including later "tz" entries, are not seen.
                                        For Each ruleValueStr As String In arrRuleValues

                                            ' For example, "grade∈contains∈C30" gives the
                                            ' parameter "grade", the operator "contains" and the
                                            ' value "C30". A value holding another "∈" makes four
                                            ' parts and the whole entry is skipped.
                                            Dim arrRuleValue As String() = ruleValueStr.Split("∈")
                                            ' Entries that do not split into exactly three parts
                                            ' are skipped and do not count as conditions.
                                            If arrRuleValue.Length <> 3 Then
                                                Continue For
                                            End If
                                            Dim paraName As String = arrRuleValue(0)
                                            Dim operatorValue As String = arrRuleValue(1)
                                            Dim compareValue As String = arrRuleValue(2)
                                            '考虑特殊情况:清单接结果连动时使用，若一><值为小分类中的值，则替换compareValue
                                            If paraName = "piecedcname" OrElse paraName = "piecedcid" Then
                                                ' With parameter piecedcname or piecedcid, the
                                                ' compare value names a remark key instead. If the
                                                ' remark has that key, the condition becomes that
                                                ' key compared with its own value. For example,
                                                ' "piecedcname∈=∈len" with remark "len∈12" tests len
                                                ' = 12, which passes, and remembers len and 12.
                                                If dicCalcRemark.ContainsKey(compareValue) Then
                                                    paraName = compareValue
                                                    compareValue = dicCalcRemark(paraName)
                                                    ' Remembered so that a match saves a copy whose
                                                    ' result is this value. When a rule has several such
                                                    ' entries, the last one found wins.
                                                    boolIsHaveUnit = True
                                                    strFuhaoSort = paraName
                                                    strBianhuaSort = compareValue
                                                End If
                                            End If

                                            ' The first "tz" entry for a parameter only records it
                                            ' as a feature to show and tests nothing. The
                                            ' parameter does not even have to exist in the remark.
                                            If compareValue = "tz" AndAlso Not lisShowChara.Contains(paraName) Then
                                                ' A second "tz" entry for the same parameter falls
                                                ' to the else branch and is tested as an ordinary
                                                ' condition against the value "tz", so it needs the
                                                ' parameter to exist in the remark.
                                                lisShowChara.Add(paraName)
                                            Else
                                                ' A condition on a parameter that the result does
                                                ' not carry fails the whole rule.
                                                If Not dicCalcRemark.ContainsKey(paraName) Then
                                                    boolIsMatch = False
                                                    Exit For
                                                End If
                                                ' Remark values are strings, so every operator below
                                                ' works on text unless it converts the value
                                                ' explicitly.
                                                Dim compareValueResult = dicCalcRemark(paraName)
                                                '下面处理清单管理中的几个prop，配置方式跟其他不一样
                                                If paraName = "fk_floor" Then
                                                    '清单匹配属性，值只能时0或1，不允许其它
                                                    Select Case compareValue
                                                        ' Conditions on fk_floor ignore the operator and use
                                                        ' the compare value alone, either as one of the
                                                        ' keywords below or as a floor number or floor
                                                        ' pattern.
                                                        Case "*"
                                                        ' "all" matches only when the result's value is 1.
                                                        ' "*" above accepts any value.
                                                        Case "all" '全部层数
                                                            ' The string is converted to a number for this
                                                            ' comparison, so "1" and "1.0" both pass; a floor
                                                            ' value that is not numeric cannot be converted and
                                                            ' raises an error.
                                                            If compareValueResult <> 1 Then
                                                                boolIsMatch = False
                                                                Exit For
                                                            End If
                                                        ' Passes whenever the floor value does not contain
                                                        ' the text 无三维编码.
                                                        Case "y" '有三维编码
                                                            If Not IsDBNull(compareValueResult) Then
                                                                If compareValueResult.Contains("无三维编码") Then
                                                                    boolIsMatch = False
                                                                    Exit For
                                                                End If
                                                            Else
                                                                boolIsMatch = False
                                                                Exit For
                                                            End If
                                                        ' Zero passes both the positive check here and the
                                                        ' negative check below. Non-numeric values fail both
                                                        ' checks.
                                                        Case "z_" '正数
                                                            If (Not IsDBNull(compareValueResult)) AndAlso IsNumeric(compareValueResult) Then
                                                                ' CInt rounds first, so "-0.4" becomes 0 and passes
                                                                ' as positive.
                                                                If CInt(compareValueResult) < 0 Then
                                                                    boolIsMatch = False
                                                                    Exit For
                                                                End If
                                                            Else
                                                                boolIsMatch = False
                                                                Exit For
                                                            End If
                                                        Case "f_" '负数
                                                            If (Not IsDBNull(compareValueResult)) AndAlso IsNumeric(compareValueResult) Then
                                                                ' Likewise "0.4" rounds to 0 and passes as negative.
                                                                If CInt(compareValueResult) > 0 Then
                                                                    boolIsMatch = False
                                                                    Exit For
                                                                End If
                                                            Else
                                                                boolIsMatch = False
                                                                Exit For
                                                            End If
                                                        ' Any other compare value is read either as one
                                                        ' floor number or as a list of numbers and ranges.
                                                        Case Else
                                                            If IsDBNull(compareValue) Then
                                                                boolIsMatch = False
                                                                Exit For
                                                            End If
                                                            ' A plain number is compared with the floor number.
                                                            ' Text that is neither a number nor a pattern
                                                            ' containing "/" or "~" fails the rule in the branch
                                                            ' below.
                                                            If IsNumeric(compareValue) Then
                                                                ' CInt rounds halves to even, so a value of "2.5"
                                                                ' compares as 2 and "3.5" as 4.
                                                                If CInt(compareValueResult) <> CInt(compareValue) Then
                                                                    boolIsMatch = False
                                                                    Exit For
                                                                End If
                                                            Else
                                                                ' A compare value such as "3~5" on its own also
                                                                ' takes this branch, because it contains "~"; the
                                                                ' split on "/" then yields that single range.
                                                                If compareValue.Contains("/") OrElse compareValue.Contains("~") Then
                                                                    '改规则值用/间隔单位，如间隔单位则要求compareValueResult不含间隔单位前的值
                                                                    '开始循环判断
                                                                    Dim isMatch As Boolean = True
                                                                    ' A "/" list with optional inclusive "~" ranges. The
                                                                    ' rule matches when the floor value equals one
                                                                    ' listed number or falls inside one range. For
                                                                    ' example, "1/3~5" matches 1, 3, 4 and 5 but not 2.
                                                                    ' A range whose start is above its end contains
                                                                    ' nothing.
                                                                    For Each val As String In compareValue.Split("/")
                                                                        ' Each piece is either a number compared directly or
                                                                        ' a range. A piece that is neither, including an
                                                                        ' empty piece from "1//3", is ignored.
                                                                        If Not IsDBNull(val) AndAlso IsNumeric(val) Then
                                                                            If CInt(compareValueResult) = CInt(val) Then
                                                                                isMatch = False
                                                                                Exit For
                                                                            End If
                                                                        ElseIf val.Contains("~") Then
                                                                            '处理1~5情况
                                                                            Dim arrSinger = val.Split("~")
                                                                            ' Both ends of a range must convert to Integer, and
                                                                            ' the text must contain a "~" followed by an end
                                                                            ' value.
                                                                            Dim intFrom As Integer = arrSinger(0)
                                                                            ' For "3~5", intFrom is 3 and intTo is 5, and the
                                                                            ' loop compares 3, 4 and 5 in turn. Text after a
                                                                            ' second "~" is ignored.
                                                                            Dim intTo As Integer = arrSinger(1)
                                                                            For i = intFrom To intTo
                                                                                If CInt(compareValueResult) = i Then
                                                                                    isMatch = False
                                                                                    Exit For
                                                                                End If
                                                                            Next
                                                                            ' Leaves the outer piece loop as soon as a range
                                                                            ' contains the value, since one hit is enough.
                                                                            If isMatch = False Then
                                                                                Exit For
                                                                            End If
                                                                        End If
                                                                    Next
                                                                    ' isMatch still being True here means no listed
                                                                    ' number or range contained the value, so the rule
                                                                    ' fails.
                                                                    If isMatch Then
                                                                        boolIsMatch = False
                                                                        Exit For
                                                                    End If
                                                                Else
                                                                    boolIsMatch = False
                                                                    Exit For
                                                                End If
                                                            End If

                                                    End Select
                                                Else
                                                    '判断当前结果的参数与规则中的计算公式
                                                    Select Case operatorValue
                                                        ' An empty result value never satisfies contains,
                                                        ' notcontains or "!=".
                                                        Case "contains"
                                                            '当前结果值包含计算公式值
                                                            If compareValueResult = "" Then
                                                                boolIsMatch = False
                                                                Exit For
                                                            End If
                                                            ' A single value is a plain substring test. Any "&"
                                                            ' or "/" switches to the compound reader below, so
                                                            ' these two characters cannot be searched for
                                                            ' literally.
                                                            If compareValue.Contains("&") OrElse compareValue.Contains("/") Then
                                                                Dim strItem As String = ""
                                                                Dim strLinkOp As String = ""
                                                                Dim boolCompare As Boolean
                                                                ' Compound values are read strictly left to right
                                                                ' with no precedence between "/" (or) and "&" (and).
                                                                ' For example, "a/b&c" is evaluated as ((has a) or
                                                                ' (has b)) and (has c), and "a&b/c" as ((has a) and
                                                                ' (has b)) or (has c). An empty item, as in "a//b",
                                                                ' is an empty string, and Contains of an empty
                                                                ' string is always true.
                                                                For k As Integer = 0 To compareValue.Length - 1
                                                                    ' Characters collect into strItem until an operator
                                                                    ' is met. At each operator the finished item is
                                                                    ' folded in using the previous operator, and the new
                                                                    ' operator is remembered for the next item.
                                                                    Dim strChar As String = compareValue(k)
                                                                    If strChar = "/" OrElse strChar = "&" Then
                                                                        If strLinkOp = "" Then
                                                                            ' The first item sets the running value without
                                                                            ' combining it with anything.
                                                                            boolCompare = compareValueResult.Contains(strItem)
                                                                        ElseIf strLinkOp = "/" Then
                                                                            boolCompare = boolCompare OrElse compareValueResult.Contains(strItem)
                                                                        ElseIf strLinkOp = "&" Then
                                                                            boolCompare = boolCompare AndAlso compareValueResult.Contains(strItem)
                                                                        End If
                                                                        strLinkOp = strChar
                                                                        strItem = ""
                                                                    Else
                                                                        ' Every other character, spaces included, becomes
                                                                        ' part of the item, so "a / b" looks for "a " and "
                                                                        ' b".
                                                                        strItem &= strChar
                                                                    End If
                                                                Next
                                                                ' After the loop the last item is still pending and
                                                                ' is folded in the same way. A trailing operator
                                                                ' leaves an empty last item, so "a/" is always true
                                                                ' because the empty item is contained in any text.
                                                                If strLinkOp = "" Then
                                                                    boolCompare = compareValueResult.Contains(strItem)
                                                                ElseIf strLinkOp = "/" Then
                                                                    boolCompare = boolCompare OrElse compareValueResult.Contains(strItem)
                                                                ElseIf strLinkOp = "&" Then
                                                                    boolCompare = boolCompare AndAlso compareValueResult.Contains(strItem)
                                                                End If
                                                                If Not boolCompare Then
                                                                    boolIsMatch = False
                                                                    Exit For
                                                                End If
                                                            ElseIf Not compareValueResult.Contains(compareValue) Then
                                                                boolIsMatch = False
                                                                Exit For
                                                            End If
                                                        ' In compound values every item is negated before
                                                        ' being combined. For example, "a/b" passes when the
                                                        ' value lacks a or lacks b.
                                                        Case "notcontains"
                                                            '当前结果值不包含计算公式值
                                                            If compareValueResult = "" Then
                                                                boolIsMatch = False
                                                                Exit For
                                                            End If
                                                            ' Same left-to-right reader as contains, with each
                                                            ' item's test negated. For "a&b" the rule passes
                                                            ' only when the value contains neither a nor b.
                                                            If compareValue.Contains("&") OrElse compareValue.Contains("/") Then
                                                                Dim strItem As String = ""
                                                                Dim strLinkOp As String = ""
                                                                Dim boolCompare As Boolean
                                                                For k As Integer = 0 To compareValue.Length - 1
                                                                    Dim strChar As String = compareValue(k)
                                                                    If strChar = "/" OrElse strChar = "&" Then
                                                                        If strLinkOp = "" Then
                                                                            boolCompare = Not compareValueResult.Contains(strItem)
                                                                        ElseIf strLinkOp = "/" Then
                                                                            boolCompare = boolCompare OrElse Not compareValueResult.Contains(strItem)
                                                                        ElseIf strLinkOp = "&" Then
                                                                            boolCompare = boolCompare AndAlso Not compareValueResult.Contains(strItem)
                                                                        End If
                                                                        strLinkOp = strChar
                                                                        strItem = ""
                                                                    Else
                                                                        strItem &= strChar
                                                                    End If
                                                                Next
                                                                If strLinkOp = "" Then
                                                                    boolCompare = Not compareValueResult.Contains(strItem)
                                                                ElseIf strLinkOp = "/" Then
                                                                    boolCompare = boolCompare OrElse Not compareValueResult.Contains(strItem)
                                                                ElseIf strLinkOp = "&" Then
                                                                    boolCompare = boolCompare AndAlso Not compareValueResult.Contains(strItem)
                                                                End If
                                                                If Not boolCompare Then
                                                                    boolIsMatch = False
                                                                    Exit For
                                                                End If
                                                            ElseIf compareValueResult.Contains(compareValue) Then
                                                                boolIsMatch = False
                                                                Exit For
                                                            End If
                                                        ' Equality compares the two strings, not numbers, so
                                                        ' "5" and "5.0" differ here although the numeric
                                                        ' operators treat them alike.
                                                        Case "=", "eq"
                                                            '当前结果值与计算公式值相等
                                                            If compareValue = compareValueResult Then
                                                                ' Continue For moves on to the next entry of the
                                                                ' rule; it does not end the rule or mark it matched.
                                                                Continue For
                                                            End If
                                                            ' Otherwise only a compound value can still pass, by
                                                            ' equality with one of its items joined left to
                                                            ' right.
                                                            If compareValue.Contains("&") OrElse compareValue.Contains("/") Then
                                                                ' For example, with value "b" the compare value
                                                                ' "a/b" passes as (a or b), while "a&b" fails
                                                                ' because one text cannot equal two different items.
                                                                Dim strItem As String = ""
                                                                Dim strLinkOp As String = ""
                                                                Dim boolCompare As Boolean
                                                                For k As Integer = 0 To compareValue.Length - 1
                                                                    Dim strChar As String = compareValue(k)
                                                                    If strChar = "/" OrElse strChar = "&" Then
                                                                        If strLinkOp = "" Then
                                                                            boolCompare = (compareValueResult = strItem)
                                                                        ElseIf strLinkOp = "/" Then
                                                                            boolCompare = boolCompare OrElse compareValueResult = strItem
                                                                        ElseIf strLinkOp = "&" Then
                                                                            boolCompare = boolCompare AndAlso compareValueResult = strItem
                                                                        End If
                                                                        strLinkOp = strChar
                                                                        strItem = ""
                                                                    Else
                                                                        strItem &= strChar
                                                                    End If
                                                                Next
                                                                If strLinkOp = "" Then
                                                                    boolCompare = (compareValueResult = strItem)
                                                                ElseIf strLinkOp = "/" Then
                                                                    boolCompare = boolCompare OrElse compareValueResult = strItem
                                                                ElseIf strLinkOp = "&" Then
                                                                    boolCompare = boolCompare AndAlso compareValueResult = strItem
                                                                End If
                                                                If Not boolCompare Then
                                                                    boolIsMatch = False
                                                                    Exit For
                                                                End If
                                                            Else
                                                                boolIsMatch = False
                                                                Exit For
                                                            End If
                                                        Case "<", "lt"
                                                            '当前结果值<计算公式值
                                                            If compareValueResult <> "" AndAlso IsNumeric(compareValueResult) Then
                                                                ' A single number is compared as a Double. Otherwise
                                                                ' a compound value is read left to right, and any
                                                                ' other text fails the rule.
                                                                If IsNumeric(compareValue) Then
                                                                    If Not (CDbl(compareValueResult) < CDbl(compareValue)) Then
                                                                        boolIsMatch = False
                                                                        Exit For
                                                                    End If
                                                                ElseIf compareValue.Contains("&") OrElse compareValue.Contains("/") Then
                                                                    Dim strItem As String = ""
                                                                    Dim strLinkOp As String = ""
                                                                    Dim boolCompare As Boolean
                                                                    For k As Integer = 0 To compareValue.Length - 1
                                                                        Dim strChar As String = compareValue(k)
                                                                        If strChar = "/" OrElse strChar = "&" Then
                                                                            If strLinkOp = "" Then
                                                                                ' Each item is converted with CDbl. For example,
                                                                                ' result 5 against "3/8" gives (5 < 3) or (5 < 8),
                                                                                ' which is true, so the condition passes.
                                                                                boolCompare = CDbl(compareValueResult) < CDbl(strItem)
                                                                            ElseIf strLinkOp = "/" Then
                                                                                boolCompare = boolCompare OrElse CDbl(compareValueResult) < CDbl(strItem)
                                                                            ElseIf strLinkOp = "&" Then
                                                                                boolCompare = boolCompare AndAlso CDbl(compareValueResult) < CDbl(strItem)
                                                                            End If
                                                                            strLinkOp = strChar
                                                                            strItem = ""
                                                                        Else
                                                                            strItem &= strChar
                                                                        End If
                                                                    Next
                                                                    If strLinkOp = "" Then
                                                                        boolCompare = CDbl(compareValueResult) < CDbl(strItem)
                                                                    ElseIf strLinkOp = "/" Then
                                                                        boolCompare = boolCompare OrElse CDbl(compareValueResult) < CDbl(strItem)
                                                                    ElseIf strLinkOp = "&" Then
                                                                        boolCompare = boolCompare AndAlso CDbl(compareValueResult) < CDbl(strItem)
                                                                    End If
                                                                    If Not boolCompare Then
                                                                        boolIsMatch = False
                                                                        Exit For
                                                                    End If
                                                                Else
                                                                    boolIsMatch = False
                                                                    Exit For
                                                                End If
                                                            Else
                                                                boolIsMatch = False
                                                                Exit For
                                                            End If
                                                        Case ">", "gt"
                                                            '当前结果值>计算公式值
                                                            If compareValueResult <> "" AndAlso IsNumeric(compareValueResult) Then
                                                                ' For example, result 5 against "2&8" gives (5 > 2)
                                                                ' and (5 > 8), which is false, so the rule fails.
                                                                If IsNumeric(compareValue) Then
                                                                    If Not (CDbl(compareValueResult) > CDbl(compareValue)) Then
                                                                        boolIsMatch = False
                                                                        Exit For
                                                                    End If
                                                                ElseIf compareValue.Contains("&") OrElse compareValue.Contains("/") Then
                                                                    Dim strItem As String = ""
                                                                    Dim strLinkOp As String = ""
                                                                    Dim boolCompare As Boolean
                                                                    For k As Integer = 0 To compareValue.Length - 1
                                                                        Dim strChar As String = compareValue(k)
                                                                        If strChar = "/" OrElse strChar = "&" Then
                                                                            If strLinkOp = "" Then
                                                                                boolCompare = CDbl(compareValueResult) > CDbl(strItem)
                                                                            ElseIf strLinkOp = "/" Then
                                                                                boolCompare = boolCompare OrElse CDbl(compareValueResult) > CDbl(strItem)
                                                                            ElseIf strLinkOp = "&" Then
                                                                                boolCompare = boolCompare AndAlso CDbl(compareValueResult) > CDbl(strItem)
                                                                            End If
                                                                            strLinkOp = strChar
                                                                            strItem = ""
                                                                        Else
                                                                            strItem &= strChar
                                                                        End If
                                                                    Next
                                                                    If strLinkOp = "" Then
                                                                        boolCompare = CDbl(compareValueResult) > CDbl(strItem)
                                                                    ElseIf strLinkOp = "/" Then
                                                                        boolCompare = boolCompare OrElse CDbl(compareValueResult) > CDbl(strItem)
                                                                    ElseIf strLinkOp = "&" Then
                                                                        boolCompare = boolCompare AndAlso CDbl(compareValueResult) > CDbl(strItem)
                                                                    End If
                                                                    If Not boolCompare Then
                                                                        boolIsMatch = False
                                                                        Exit For
                                                                    End If
                                                                Else
                                                                    boolIsMatch = False
                                                                    Exit For
                                                                End If
                                                            Else
                                                                boolIsMatch = False
                                                                Exit For
                                                            End If
                                                        Case ">=", "ge", "gte"
                                                            '当前结果值>=计算公式值
                                                            If compareValueResult <> "" AndAlso IsNumeric(compareValueResult) Then
                                                                If IsNumeric(compareValue) Then
                                                                    If Not (CDbl(compareValueResult) >= CDbl(compareValue)) Then
                                                                        boolIsMatch = False
                                                                        Exit For
                                                                    End If
                                                                ElseIf compareValue.Contains("&") OrElse compareValue.Contains("/") Then
                                                                    Dim strItem As String = ""
                                                                    Dim strLinkOp As String = ""
                                                                    Dim boolCompare As Boolean
                                                                    For k As Integer = 0 To compareValue.Length - 1
                                                                        Dim strChar As String = compareValue(k)
                                                                        If strChar = "/" OrElse strChar = "&" Then
                                                                            If strLinkOp = "" Then
                                                                                boolCompare = CDbl(compareValueResult) >= CDbl(strItem)
                                                                            ElseIf strLinkOp = "/" Then
                                                                                boolCompare = boolCompare OrElse CDbl(compareValueResult) >= CDbl(strItem)
                                                                            ElseIf strLinkOp = "&" Then
                                                                                boolCompare = boolCompare AndAlso CDbl(compareValueResult) >= CDbl(strItem)
                                                                            End If
                                                                            strLinkOp = strChar
                                                                            strItem = ""
                                                                        Else
                                                                            strItem &= strChar
                                                                        End If
                                                                    Next
                                                                    If strLinkOp = "" Then
                                                                        boolCompare = CDbl(compareValueResult) >= CDbl(strItem)
                                                                    ElseIf strLinkOp = "/" Then
                                                                        boolCompare = boolCompare OrElse CDbl(compareValueResult) >= CDbl(strItem)
                                                                    ElseIf strLinkOp = "&" Then
                                                                        boolCompare = boolCompare AndAlso CDbl(compareValueResult) >= CDbl(strItem)
                                                                    End If
                                                                    If Not boolCompare Then
                                                                        boolIsMatch = False
                                                                        Exit For
                                                                    End If
                                                                Else
                                                                    boolIsMatch = False
                                                                    Exit For
                                                                End If
                                                            Else
                                                                boolIsMatch = False
                                                                Exit For
                                                            End If
                                                        Case "<=", "le", "lte"
                                                            '当前结果值<=计算公式值
                                                            If compareValueResult <> "" AndAlso IsNumeric(compareValueResult) Then
                                                                If IsNumeric(compareValue) Then
                                                                    If Not (CDbl(compareValueResult) <= CDbl(compareValue)) Then
                                                                        boolIsMatch = False
                                                                        Exit For
                                                                    End If
                                                                ElseIf compareValue.Contains("&") OrElse compareValue.Contains("/") Then
                                                                    Dim strItem As String = ""
                                                                    Dim strLinkOp As String = ""
                                                                    Dim boolCompare As Boolean
                                                                    For k As Integer = 0 To compareValue.Length - 1
                                                                        Dim strChar As String = compareValue(k)
                                                                        If strChar = "/" OrElse strChar = "&" Then
                                                                            If strLinkOp = "" Then
                                                                                boolCompare = CDbl(compareValueResult) <= CDbl(strItem)
                                                                            ElseIf strLinkOp = "/" Then
                                                                                boolCompare = boolCompare OrElse CDbl(compareValueResult) <= CDbl(strItem)
                                                                            ElseIf strLinkOp = "&" Then
                                                                                boolCompare = boolCompare AndAlso CDbl(compareValueResult) <= CDbl(strItem)
                                                                            End If
                                                                            strLinkOp = strChar
                                                                            strItem = ""
                                                                        Else
                                                                            strItem &= strChar
                                                                        End If
                                                                    Next
                                                                    If strLinkOp = "" Then
                                                                        boolCompare = CDbl(compareValueResult) <= CDbl(strItem)
                                                                    ElseIf strLinkOp = "/" Then
                                                                        boolCompare = boolCompare OrElse CDbl(compareValueResult) <= CDbl(strItem)
                                                                    ElseIf strLinkOp = "&" Then
                                                                        boolCompare = boolCompare AndAlso CDbl(compareValueResult) <= CDbl(strItem)
                                                                    End If
                                                                    If Not boolCompare Then
                                                                        boolIsMatch = False
                                                                        Exit For
                                                                    End If
                                                                Else
                                                                    boolIsMatch = False
                                                                    Exit For
                                                                End If
                                                            Else
                                                                boolIsMatch = False
                                                                Exit For
                                                            End If
                                                        Case "!=", "ne"
                                                            '当前结果值与计算公式值不相等
                                                            If compareValueResult = "" Then
                                                                boolIsMatch = False
                                                                Exit For
                                                            End If
                                                            If compareValue.Contains("&") OrElse compareValue.Contains("/") Then
                                                                Dim strItem As String = ""
                                                                Dim strLinkOp As String = ""
                                                                Dim boolCompare As Boolean
                                                                For k As Integer = 0 To compareValue.Length - 1
                                                                    Dim strChar As String = compareValue(k)
                                                                    If strChar = "/" OrElse strChar = "&" Then
                                                                        If strLinkOp = "" Then
                                                                            boolCompare = (compareValueResult <> strItem)
                                                                        ElseIf strLinkOp = "/" Then
                                                                            boolCompare = boolCompare OrElse compareValueResult <> strItem
                                                                        ElseIf strLinkOp = "&" Then
                                                                            boolCompare = boolCompare AndAlso compareValueResult <> strItem
                                                                        End If
                                                                        strLinkOp = strChar
                                                                        strItem = ""
                                                                    Else
                                                                        strItem &= strChar
                                                                    End If
                                                                Next
                                                                If strLinkOp = "" Then
                                                                    boolCompare = (compareValueResult <> strItem)
                                                                ElseIf strLinkOp = "/" Then
                                                                    boolCompare = boolCompare OrElse compareValueResult <> strItem
                                                                ElseIf strLinkOp = "&" Then
                                                                    boolCompare = boolCompare AndAlso compareValueResult <> strItem
                                                                End If
                                                                If Not boolCompare Then
                                                                    boolIsMatch = False
                                                                    Exit For
                                                                End If
                                                            ElseIf compareValueResult = compareValue Then
                                                                boolIsMatch = False
                                                                Exit For
                                                            End If

                                                    End Select
                                                End If
                                            End If
                                        Next
                                        ' In Water or ShanXi mode, each display feature is written
                                        ' into dynamicProperty as "key∈value∑". It uses the first
                                        ' remark key whose name contains the feature name and has
                                        ' a non-empty value. A feature whose name already appears
                                        ' in dynamicProperty is not added again.
                                        If ((AutoSort And AutoMode.Water) = AutoMode.Water OrElse (AutoSort And AutoMode.ShanXi) = AutoMode.ShanXi) AndAlso boolIsMatch Then
                                            '将需显示的特征添加至计算结果的动态属性
                                            For Each strChara As String In lisShowChara
                                                For Each strKey As String In dicCalcRemark.Keys
                                                    ' The feature name is matched as a substring of the
                                                    ' key, so a feature "len" also picks a key such as
                                                    ' "lenTotal" when that key is met first.
                                                    If strKey.Contains(strChara) AndAlso Not String.IsNullOrEmpty(dicCalcRemark(strKey)) Then
                                                        ' The test looks for the feature name anywhere in
                                                        ' the accumulated text, so a feature whose name
                                                        ' occurs inside an earlier key or value is also
                                                        ' skipped.
                                                        If Not String.IsNullOrEmpty(calcResult.dynamicProperty) AndAlso calcResult.dynamicProperty.Contains(strChara) Then
                                                            Continue For
                                                        End If
                                                        ' For example, key "len" with value "12" appends
                                                        ' "len∈12∑".
                                                        calcResult.dynamicProperty &= strKey & "∈" & dicCalcRemark(strKey) & "∑"
                                                        Exit For
                                                    End If
                                                Next
                                            Next
                                        End If
                                    Else
                                        boolIsMatch = False
                                    End If
                                    ' The items of a rule are looked up by rule id and then by the
                                    ' calculation prop. Rules without items still collect the
                                    ' result, which is then only saved if items exist for it.
                                    If boolIsMatch Then
                                        Dim rule_id As Integer = ruleForInstance.id
                                        ' dicQDDEResult is keyed by text, so the integer rule id
                                        ' is converted for this lookup and the one below.
                                        If dicQDDEResult.ContainsKey(rule_id) Then
                                            Dim dicRuleQDDEResult As Dictionary(Of String, List(Of AutoQDDEData)) = dicQDDEResult(rule_id)
                                            If dicRuleQDDEResult.ContainsKey(prop) Then
                                                Dim listDataResult As List(Of AutoQDDEData) = dicRuleQDDEResult(prop)
                                                ' A rule id gets its entry on the first match that
                                                ' has items. A rule that never matches with items
                                                ' leaves no entry, and SaveData then skips its
                                                ' collected results.
                                                If dicAutoQDDEResult.ContainsKey(rule_id) Then
                                                    dicInstanceQDDEResult = dicAutoQDDEResult.Item(rule_id)
                                                Else
                                                    dicInstanceQDDEResult = New Dictionary(Of String, List(Of AutoQDDEData))
                                                    dicAutoQDDEResult.Add(rule_id, dicInstanceQDDEResult)
                                                End If
                                                ' The first item list stored for a rule and prop is
                                                ' kept. Later matches only add results.
                                                If Not dicInstanceQDDEResult.ContainsKey(prop) Then
                                                    dicInstanceQDDEResult.Add(prop, listDataResult)
                                                End If
                                            End If
                                            ' The result lists use the same rule ids as
                                            ' dicAutoQDDEResult, which is how SaveData pairs each
                                            ' result with that rule's items.
                                            If dicCalcResult.ContainsKey(rule_id) Then
                                                listCalcResult = dicCalcResult(rule_id)
                                            Else
                                                listCalcResult = New List(Of DataResluts)
                                                dicCalcResult.Add(rule_id, listCalcResult)
                                            End If
                                            '计算结果prop属性赋值
                                            If (AutoSort And AutoMode.Water) = AutoMode.Water Then
                                                ' Water mode copies the features into remark at
                                                ' match time. A later rule clearing dynamicProperty
                                                ' on this same object therefore leaves the saved
                                                ' remark unchanged.
                                                calcResult.remark = calcResult.dynamicProperty.Clone
                                            End If
                                            ' boolIsHaveUnit is reset per result, per rule and
                                            ' after a match.
                                            If boolIsHaveUnit Then '添加一个复合结果
                                                ' A rewritten piecedc condition saves a deep copy
                                                ' whose result is the remembered value. This keeps
                                                ' the shared result object, which other rules may
                                                ' also add, unchanged.
                                                Dim copyCalcResult As DataResluts = PeltaTia.ObjectDeepCopy.XmlDeepCopy(Of DataResluts)(calcResult)
                                                '处理结果
                                                copyCalcResult.result = strBianhuaSort

                                                listCalcResult.Add(copyCalcResult)
                                            Else
                                                ' The stored entry is the live object, so
                                                ' ReplaceRemark in SaveData later edits this same
                                                ' object's remark.
                                                listCalcResult.Add(calcResult)
                                            End If
                                            boolIsHaveUnit = False
                                            '将已匹配清单的计算结果标记为已匹配清单
                                            If Not unitResutl Then
                                                ' Only this flag keeps the result out of the
                                                ' unmatched list. This method only ever sets the
                                                ' matched property to False, never to True.
                                                unitResutl = True
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                            '如果循环完所有属性该计算结果还未匹配到清单，则将改计算结果保存至未匹配清单自定义结果列表中，最后显示该结果
                            If Not unitResutl Then
                                ' The flag is set so that GetUnMatchedResult and
                                ' FillUnMatchedDatatable, which both select on matched being
                                ' False, agree with this list.
                                Dim cacResult As DataResluts = calcResult
                                calcResult.matched = False '未匹配到清单的计算结果
                                unmatchedResult.Add(cacResult)
                            End If

                        Next
                    End If
                Next
            Else
                ' All results of an instance without rules are flagged unmatched and collected.
                Dim dicInstanceCalcData As Dictionary(Of String, List(Of DataResluts)) = dicQDCalculationResult(instanceid)
                For Each cacRes As List(Of DataResluts) In dicInstanceCalcData.Values
                    For Each res As DataResluts In cacRes
                        res.matched = False '未匹配到清单的计算结果
                        unmatchedResult.Add(res)
                    Next
                Next
            End If
        Next

        ' Nothing is written unless at least one result matched a rule that has items.
        If dicAutoQDDEResult.Count > 0 AndAlso dicCalcResult.Count > 0 Then
            ' The mode text and mode flags pass through unchanged, and the ByRef counters come
            ' back advanced past the last saved pair.
            SaveData(mode, AutoSort, dicAutoQDDEResult, dicCalcResult, qddeId, resultId)
        End If

    End Sub

    ''' <summary>
    ''' Writes the matched items and results to the two automatic tables. The ids are passed by
    ''' reference so numbering continues across calls.
    ''' </summary>
    Private Sub SaveData(ByVal mode As String, ByVal isAutoSort As AutoMode, ByVal dicInstanceQDDEResult As Dictionary(Of Integer, Dictionary(Of String, List(Of AutoQDDEData))), ByVal dicCalcResult As Dictionary(Of Integer, List(Of DataResluts)), ByRef qddeId As Integer, ByRef resultId As Integer)
        If dicInstanceQDDEResult Is Nothing OrElse dicInstanceQDDEResult.Count = 0 OrElse dicCalcResult Is Nothing OrElse dicCalcResult.Count = 0 Then Return

        Dim dicInstanceQDDEResultByInstanceId As Dictionary(Of String, List(Of AutoQDDEData)) = Nothing
        Dim sql As String = ""
        ' The keys are the rule ids gathered by ApplyByMode, and each rule's result list is read
        ' from dicCalcResult under the same key.
        For Each instanceid As Integer In dicInstanceQDDEResult.Keys
            dicInstanceQDDEResultByInstanceId = dicInstanceQDDEResult(instanceid)
            If dicInstanceQDDEResultByInstanceId IsNot Nothing AndAlso dicInstanceQDDEResultByInstanceId.Count > 0 Then
                If dicCalcResult.ContainsKey(instanceid) Then
                    Dim listByInstanceId As List(Of DataResluts) = dicCalcResult(instanceid)
                    If listByInstanceId IsNot Nothing AndAlso listByInstanceId.Count > 0 Then
                        ' Results are visited in match order, and every qualifying item of a
                        ' result forms a pair, so one result with two items yields two item rows
                        ' and two result rows.
                        For Each resData As DataResluts In listByInstanceId
                            ' Per rule, the matched items are stored under the calculation prop in
                            ' the matching step but looked up here by the result's countitem. A
                            ' result is saved only when these two coincide and the item's own
                            ' countitem is the same as well.
                            If dicInstanceQDDEResultByInstanceId.ContainsKey(resData.countitem) Then
                                ' This is the item list stored under the prop that equals this
                                ' result's countitem.
                                Dim listQDDE As List(Of AutoQDDEData) = dicInstanceQDDEResultByInstanceId(resData.countitem)
                                For Each qddeData As AutoQDDEData In listQDDE
                                    ' Only items whose prop equals the mode are written. The
                                    ' caller passes the table name tzb_cacdatazdy.
                                    If qddeData.prop <> mode Then
                                        Continue For
                                    End If
                                    If resData.countitem = qddeData.countitem Then
                                        ' Each result-and-item pair gives one item row and one
                                        ' result row. The second value is the rule id, and qddeId
                                        ' is written both as the first and the twelfth value.
                                        sql = "insert into Basic_Calculation_Result_Auto values(?,?,?,?,?,?,?,?,?,?,?,?,?)"
                                        ' The parameters are added positionally in the column
                                        ' order of the table, so the thirteen values must stay in
                                        ' step with the thirteen placeholders.
                                        _projDb.SQLParameters.Clear()
                                        _projDb.SQLParameters.Add(qddeId)
                                        _projDb.SQLParameters.Add(instanceid)
                                        _projDb.SQLParameters.Add(qddeData.parent_id)
                                        _projDb.SQLParameters.Add(qddeData.qd_no)
                                        _projDb.SQLParameters.Add(qddeData.qd_name)
                                        _projDb.SQLParameters.Add(qddeData.qd_dw)
                                        _projDb.SQLParameters.Add(qddeData.countitem)
                                        _projDb.SQLParameters.Add(qddeData.prop)
                                        _projDb.SQLParameters.Add(qddeData.addstr)
                                        _projDb.SQLParameters.Add(qddeData.calcrule)
                                        _projDb.SQLParameters.Add(qddeData.express)
                                        _projDb.SQLParameters.Add(qddeId)
                                        _projDb.SQLParameters.Add(qddeData.fbName)
                                        If Not _projDb.ExecuteSQLCommand(sql, True, "") Then

                                        End If

                                        '更新清单后续匹配不上的提量计算结果的remark
                                        sql = "replace into Basic_Calculation_Result_auto_de 
(id,qddeid,floorfrom,floorto,papername,TQD,fno,fid,Gj_name,position,formula,
result,pfid,ps_orderid,remark,extracalculation,guid,proName,isRevitLineDoc,singleName) 
values (?,?,?,?,?,?,?,?,?,?,?,
?,?,?,?,NULL,?,?,?,?)"
                                        ' This must run before the parameters below are built,
                                        ' because they read resData.remark after it has been
                                        ' rewritten. resData can be the shared result object, so a
                                        ' second item for the same result rewrites a remark that
                                        ' was already rewritten once.
                                        If (isAutoSort And AutoMode.Auto) = AutoMode.Auto Then '如果是清单发生变化，将remark中的清单方向标签使用清单定额对应的方向标签替换
                                            ' After this call resData.remark holds only the
                                            ' configured directions and display features, and that
                                            ' text is what the result row stores.
                                            ReplaceRemark(qddeData.qd_no, resData, "tzb_cacdatazdy")
                                        End If

                                        ' Cleared again because the item row's values are still in
                                        ' the shared parameter list.
                                        _projDb.SQLParameters.Clear()
                                        _projDb.SQLParameters.Add(resultId)
                                        ' The result row records the id of the item row written
                                        ' just before it, which links each result row to its item
                                        ' row.
                                        _projDb.SQLParameters.Add(qddeId)
                                        ' floorfrom and floorto must convert to Integer.
                                        _projDb.SQLParameters.Add(CInt(resData.floorfrom))
                                        _projDb.SQLParameters.Add(CInt(resData.floorto))
                                        _projDb.SQLParameters.Add(resData.papername)
                                        ' TQD is stored as "TQD_cptclass", for example "A_B".
                                        _projDb.SQLParameters.Add(String.Format("{0}_{1}", resData.TQD, resData.cptclass))
                                        _projDb.SQLParameters.Add(resData.fno)
                                        _projDb.SQLParameters.Add(resData.fid)
                                        _projDb.SQLParameters.Add(resData.Gj_name)
                                        _projDb.SQLParameters.Add(resData.position)
                                        _projDb.SQLParameters.Add(resData.formula)
                                        ' For a copied result this is the remembered piecedc
                                        ' value, not the originally calculated result.
                                        _projDb.SQLParameters.Add(resData.result)
                                        _projDb.SQLParameters.Add(resData.pfid)
                                        _projDb.SQLParameters.Add(resData.ps_orderid)
                                        _projDb.SQLParameters.Add(resData.remark)
                                        _projDb.SQLParameters.Add("")
                                        _projDb.SQLParameters.Add(resData.guid)
                                        _projDb.SQLParameters.Add(resData.proName)
                                        _projDb.SQLParameters.Add(resData.isRevitLineDoc)
                                        _projDb.SQLParameters.Add(resData.singleName)

                                        If Not _projDb.ExecuteSQLCommand(sql, True, "") Then

                                        End If
                                        ' Both ids start at 1 after the tables are emptied and
                                        ' advance together on every pair. For example, three saved
                                        ' pairs give ids 1, 2 and 3 in both tables, with each
                                        ' result row pointing at the item row of the same number.
                                        ' A failed insert still advances them.
                                        qddeId += 1
                                        resultId += 1
                                    End If
                                Next

                            End If
                        Next
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' 未匹配清单的那部分自定义计算结果处理
    ''' </summary>
    ''' <param name="dicQDDECalculationResult"></param>
    ''' <returns></returns>
    Private Function GetUnMatchedResult(ByVal dicQDDECalculationResult As Dictionary(Of String, List(Of DataResluts))) As Dictionary(Of String, List(Of DataResluts))
        ' Reads only the matched flag and tests no rules, so it reflects whatever the last
        ' matching run left on these objects.
        If dicQDDECalculationResult Is Nothing OrElse dicQDDECalculationResult.Count = 0 Then Return Nothing
        Dim dicUnMatchedResult As New Dictionary(Of String, List(Of DataResluts))
        Dim listResult As List(Of DataResluts) = Nothing
        ' Collects the results not flagged as matched for each key. Every key gets a list,
        ' possibly empty, and Nothing is returned for missing or empty input.
        For Each instanceid As Integer In dicQDDECalculationResult.Keys
            If dicUnMatchedResult.ContainsKey(instanceid) Then
                listResult = dicUnMatchedResult.Item(instanceid)
            Else
                listResult = New List(Of DataResluts)
                dicUnMatchedResult.Add(instanceid, listResult)
            End If
            For Each res As DataResluts In dicQDDECalculationResult(instanceid)
                ' A result is taken when its matched flag is False; ApplyByMode sets that flag on
                ' every result it could not match.
                If Not res.matched Then
                    listResult.Add(res)
                End If
            Next
        Next
        Return dicUnMatchedResult
    End Function

    ''' <summary>
    ''' Builds a table of unmatched results keyed by floor. Nothing is returned when there is no
    ''' input or no floor names, and an empty table when every result matched.
    ''' </summary>
    Private Function FillUnMatchedDatatable(ByVal dicQDDECalculationResult As Dictionary(Of Integer, List(Of DataResluts))) As DataTable
        ' The input keys are looked up as floor numbers in the floor-name table built below.
        If dicQDDECalculationResult Is Nothing OrElse dicQDDECalculationResult.Count = 0 Then Return Nothing

        ' The table is built even when no floor has a name match, and is then returned empty.
        Dim dt As New DataTable
        Dim dc As New DataColumn
        ' The nine columns receive, in order: the row number, the name read for the floor, the
        ' component id, the floor, the component name, the position, the formula and the remark
        ' twice.
        dt.Columns.Add("序号")
        dt.Columns.Add("单项工程")
        dt.Columns.Add("新建标段层次")
        dt.Columns.Add("新建三维编码")
        dt.Columns.Add("名称")
        dt.Columns.Add("规格型号")
        dt.Columns.Add("内控算式")
        dt.Columns.Add("备注")
        dt.Columns.Add("对煤风规则")
        '先查询工程名称
        Dim sql As String = "select tb1.*,tb2.gcmc from (select floor,count(1) from tzb_fkappellation group by floor) tb1 left join 
(select * from tzb_fkappellation group by floor) tb2 on tb1.floor=tb2.floor "
        Dim dsFloor As DataSet = Nothing
        ' The query takes no parameters, but the shared list is cleared so values from an earlier
        ' statement are not sent with it.
        _projDb.SQLParameters.Clear()
        ' One name per floor is taken from tzb_fkappellation. When a floor has several rows,
        ' SQLite picks the name from an arbitrary one of them.
        If Not _projDb.QueryInterfacePara(sql, dsFloor, "") OrElse dsFloor.Tables.Count = 0 OrElse dsFloor.Tables(0).Rows.Count = 0 Then Return Nothing

        ' Floor number to name, filled from the query. Rows with a null floor are skipped, and a
        ' repeated floor keeps its first name.
        Dim dicFloorGcmc As New Dictionary(Of Integer, String)
        For Each row As DataRow In dsFloor.Tables(0).Rows
            If IsDBNull(row("floor")) Then
                Continue For
            Else
                ' Row values are objects here; the floor value is converted to Integer for both
                ' the key check and the add.
                If Not dicFloorGcmc.ContainsKey(row("floor")) Then
                    dicFloorGcmc.Add(row("floor"), row("gcmc"))
                End If
            End If
        Next


        Dim listResults As List(Of DataResluts) = Nothing
        ' Numbering is shared across all floors, so rows are numbered continuously in the
        ' enumeration order of the floor keys.
        Dim index As Integer = 1
        Dim floorGcmc As String

        ' Floors without a name are left out entirely, including their unmatched results.
        For Each floor As Integer In dicQDDECalculationResult.Keys
            If dicFloorGcmc.ContainsKey(floor) Then
                floorGcmc = dicFloorGcmc(floor)
            Else
                Continue For
            End If
            listResults = dicQDDECalculationResult(floor)
            If listResults IsNot Nothing AndAlso listResults.Count > 0 Then
                For Each calData As DataResluts In listResults
                    If Not calData.matched Then
                        ' The row number counts only rows actually added, starting at 1. The
                        ' remark fills both of the last two columns.
                        dt.Rows.Add(index, floorGcmc, calData.Gj_id, calData.floorfrom, calData.Gj_name, calData.position, calData.formula, calData.remark, calData.remark)
                        index += 1
                    End If
                Next
            End If
        Next

        Return dt
    End Function

    '如果是大部分清单，则需将清单方向编码替换
    Private Sub ReplaceRemark(ByVal qd_no As String, ByRef elementData As DataResluts, ByVal tzTableName As String)
        '获取清单下的所有方向编码及其子分类
        Dim dicFx As New Dictionary(Of String, String)
        ' Rebuilds a saved result's remark from the direction settings of the item numbered qd_no.
        ' It only runs when the Auto flag is set, and it leaves the remark unchanged when no
        ' settings exist.
        Dim dicCur As New Dictionary(Of String, String)
        Dim strSql As String = ""
        Dim ds As DataSet = Nothing
        Dim remark As String = ""

        ' With no remark, dicCur holds only fk_floor and jjmc taken from the result's own fields.
        If elementData.remark Is Nothing OrElse String.IsNullOrEmpty(elementData.remark) Then
        Else
            ' Only segments that split into exactly two parts are kept, and the first occurrence
            ' of a key wins.
            Dim arrsplit As String() = elementData.remark.Split("∑")
            For i = 0 To arrsplit.Length - 1
                If arrsplit(i) Is Nothing OrElse String.IsNullOrEmpty(arrsplit(i)) Then
                    Continue For
                End If
                ' A segment with more than one "∈" splits into three or more parts and is dropped
                ' here. The matching step instead keeps everything after the first "∈" as the
                ' value, so "a∈b∈c" counts there but not here.
                Dim arrsinfo As String() = arrsplit(i).Split("∈")
                If Not dicCur.ContainsKey(arrsinfo(0)) Then
                    If arrsinfo.Length = 2 Then
                        dicCur.Add(arrsinfo(0), arrsinfo(1))
                    End If
                End If
            Next
        End If
        ' Unlike the matching step, existing remark entries for fk_floor and jjmc win here over
        ' the result's own fields.
        If Not dicCur.ContainsKey("fk_floor") Then
            dicCur.Add("fk_floor", elementData.floorfrom)
        End If
        If Not dicCur.ContainsKey("jjmc") Then
            dicCur.Add("jjmc", elementData.Gj_name)
        End If

        ' This reads from g_db, not the project database, filtered by the table name and the item
        ' number.
        strSql = "select fxbm/name,fxbz/forcechoose,fxbz/defaultValue from k_fxUserElectric where Kind = ? and ser_no = ?"

        ' g_db keeps its own parameter list; the two values fill Kind and ser_no in that order.
        g_db.SQLParameters.Clear()
        g_db.SQLParameters.Add(tzTableName)
        g_db.SQLParameters.Add(qd_no)
        ' With no settings for the item, the remark is left exactly as it was.
        If Not g_db.QueryInterfacePara(strSql, ds, "") OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
            '如果清单参数不匹配
            Return
        End If

        Dim defaultValue As String = ""

        ' Rows are handled in query order. A later row with the third column equal to 1 overwrites
        ' an earlier value for the same name, while other rows never replace an existing one.
        For Each row As DataRow In ds.Tables(0).Rows
            ' When the third column is 1, the direction takes the result's current remark value. A
            ' name missing from the remark leaves Nothing, which is written as an empty value.
            If Not IsDBNull(row(2)) AndAlso row(2) = 1 Then
                defaultValue = ""
                ' For example, a row named "len" with a remark holding "len∈12" gives that
                ' direction the value 12.
                dicCur.TryGetValue(row(0), defaultValue)

                dicFx(row(0)) = defaultValue
            Else
                '循环判断所有的结构是否配置清单方向，未配置则使用托压梁的默认方向，同时清单方向关联系统选择时末进行界面配置，则使用结果里面的默认方向
                If dicFx.ContainsKey(row(0)) Then
                    '已添加的方向
                    Continue For
                Else
                    ' Otherwise the second column supplies the value, and a null there is written
                    ' as empty. A name seen earlier in the rows keeps its first value.
                    If row(1) Is Nothing OrElse IsDBNull(row(1)) Then
                        dicFx.Add(row(0), "")
                    Else
                        dicFx.Add(row(0), row(1))
                    End If
                End If
            End If
        Next

        Dim arrsArr As String()
        ' Display features from dynamicProperty are appended only for names not already set by the
        ' settings.
        If elementData.dynamicProperty Is Nothing OrElse String.IsNullOrEmpty(elementData.dynamicProperty) Then
        Else
            ' dynamicProperty holds what the last rule tested on this object left there, so it may
            ' be empty even when an earlier rule matched the result.
            arrsArr = elementData.dynamicProperty.Split("∑")
            For j = 0 To arrsArr.Length - 1
                If arrsArr(j) Is Nothing OrElse String.IsNullOrEmpty(arrsArr(j)) Then
                    Continue For
                End If
                ' As with the remark, only two-part segments count; dynamicProperty was written by
                ' the matching step in the same "key∈value∑" form.
                Dim arrsinfo As String() = arrsArr(j).Split("∈")
                If Not dicFx.ContainsKey(arrsinfo(0)) Then
                    If arrsinfo.Length = 2 Then
                        dicFx.Add(arrsinfo(0), arrsinfo(1))
                    End If
                End If
            Next
        End If

        ' The new remark holds only the configured directions and the display features. Every
        ' other earlier entry, including fk_floor and jjmc unless configured, is dropped.
        For Each ss As KeyValuePair(Of String, String) In dicFx
            ' For example, directions a with 1 and b with 2 give "a∈1∑b∈2∑", following the
            ' dictionary's enumeration order.
            remark &= ss.Key & "∈" & ss.Value & "∑"
        Next

        ' The remark is rewritten on the object itself, so the caller sees the change.
        elementData.remark = remark
    End Sub

End Class
