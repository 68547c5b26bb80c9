' Matches component calculation results against user-defined rules and writes the bill (清单) and
' quota (定额) items that each matching rule carries into the project database. ApplyQDDEByZdyResult
' gets the rules, the item catalogue and the calculation results from an
' AZAutoQDDEDataPreparation, empties pub_cpt_item_detail and ins_compute_result, and then calls
' ApplyByMode once for bills and once for quotas. ApplyByMode parses each result's remark into
' key/value pairs and tests them against every rule of the result's group. It collects the matches
' per rule id and passes them to SaveData, which inserts an item row and a linked result row for
' each accepted pair of result and catalogue item. The two passes share the resultId counter,
' passed by reference, and the _saveFailed flag, which the entry method resets and then reads. Two
' more helpers gather or tabulate the results whose matched flag is False.
Imports RaldaZa.Az3D.Base
Imports RaldaZa.Az3D.Base.AzData
Imports RaldaZa.NetExtension
Imports ReportCommonLib
Imports PeltaTia

''' <summary>
''' 计算结果自动化套定额执行类
''' </summary>
Public Class AZAutoQDDEApplication
    ''' <summary>
    ''' Project database taken from the document in the constructor; the deletes, every insert and
    ''' the class query in FillUnMatchedDatatable all run on it.
    ''' </summary>
    Private _projDb As SdfDB
    ''' <summary>
    ''' Kept so the data preparation object can be built from the same document the database came
    ''' from.
    ''' </summary>
    Private _projectDocument As ProjectDocument3D
    ''' <summary>
    ''' Built in the constructor over the same SdfDB that _projDb holds.
    ''' </summary>
    Private _projDBOperation As ProjDBOperation
    ''' <summary>
    ''' Configuration that is only handed on to the data preparation object.
    ''' </summary>
    Private _AzXmlConfig As AzXmlConfig3D
    ''' <summary>
    ''' Source of the rules, the bill/quota catalogue and the calculation results. The entry method
    ''' calls GetCalculationResult(True) for the bill pass and GetCalculationResult(False) for the
    ''' quota pass.
    ''' </summary>
    Private _autoDataPreparation As AZAutoQDDEDataPreparation
    ''' <summary>
    ''' SaveData sets this to True whenever an insert reports failure, and the entry method clears
    ''' it after the deletes and returns its negation. Later inserts still run after a failure, so
    ''' one failed row does not stop a pass.
    ''' </summary>
    Private _saveFailed As Boolean


    ''' <summary>
    ''' The document must already carry its ProjectDB, because the database field and the operation
    ''' wrapper are taken from it here. The data preparation object is created last, from the same
    ''' document and configuration.
    ''' </summary>
    Public Sub New(projeDoc As ProjectDocument3D, XmlConfig As AzXmlConfig3D)
        _projectDocument = projeDoc
        _projDb = projeDoc.ProjectDB
        _projDBOperation = New ProjDBOperation(_projDb)
        _AzXmlConfig = XmlConfig
        _autoDataPreparation = New AZAutoQDDEDataPreparation(_projectDocument, _AzXmlConfig)
    End Sub

    ''' <summary>
    ''' Runs the bill pass and then the quota pass against the same rule set and the same catalogue
    ''' of bill and quota items. Returns False without touching the database when either the rules
    ''' or the catalogue come back empty. Once past those checks, both output tables are wiped, so a
    ''' run that matches nothing still leaves them empty and returns True; a failed insert makes it
    ''' return False. dicUnmatchedQD receives the bill-pass results that no rule claimed, and
    ''' dicUnmatchedDE the quota-pass ones.
    ''' </summary>
    Public Function ApplyQDDEByZdyResult(ByRef dicUnmatchedQD As Dictionary(Of String, List(Of DataResluts)), ByRef dicUnmatchedDE As Dictionary(Of String, List(Of DataResluts))) As Boolean
        '获取规则数据
        Dim dicRuleData As Dictionary(Of Integer, Dictionary(Of Integer, RuleData)) = _autoDataPreparation.GetMatchRule()

        ' With no rules nothing can match. Returning here, before the deletes, leaves the previous
        ' run's rows in both tables.
        If dicRuleData Is Nothing OrElse dicRuleData.Count = 0 Then Return False

        '获取清单定额信息
        Dim dicDefaultQDDE As Dictionary(Of String, Dictionary(Of String, List(Of AutoQDDEData))) = _autoDataPreparation.GetDefaultQDDE()

        ' The same early exit applies to an empty catalogue, and again the earlier rows stay
        ' because the deletes below have not run yet.
        If dicDefaultQDDE Is Nothing OrElse dicDefaultQDDE.Count = 0 Then Return False

        '获取需要自动化套定额的清单计算结果
        Dim dicCycleCalcResult As Dictionary(Of Integer, Dictionary(Of String, List(Of DataResluts))) = _autoDataPreparation.GetCalculationResult(True)


        Dim strSql As String = ""

        '2023-09-04 此处将修改为清除清单、定额所有数据。一次性套完
        '先清理上次成果
        strSql = "delete from pub_cpt_item_detail"
        ' Both tables are emptied before either pass, so the bill and quota passes write into
        ' empty tables. If the results come back empty, ApplyByMode returns at its guard and the
        ' tables stay empty.
        _projDb.ExecuteSQLCommand(strSql, True, "")
        strSql = "delete from ins_compute_result"
        _projDb.ExecuteSQLCommand(strSql, True, "")
        ' The flag is cleared only after the deletes, so the return value reflects only the
        ' outcome of the inserts in SaveData.
        _saveFailed = False


        '声明自动递增id
        Dim mode As String = "清单"
        ' qddeId is passed along by reference, but SaveData overwrites it with each catalogue
        ' item's id before every use, so its starting value never reaches the database.
        Dim qddeId As Integer = 1
        ' resultId starts at 1 and travels by reference through both ApplyByMode calls. The quota
        ' pass therefore goes on numbering ins_compute_result rows from where the bill pass
        ' stopped, and the two passes produce no overlapping ids.
        Dim resultId As Integer = 1
        '执行清单规则
        Dim dicQDUnmatchedResult As Dictionary(Of String, List(Of DataResluts)) = Nothing
        ' Both passes use the same rule and catalogue dictionaries. The mode decides which
        ' catalogue items SaveData keeps, since it skips every item whose prop differs from mode.
        ApplyByMode(mode, dicRuleData, dicCycleCalcResult, dicDefaultQDDE, qddeId, resultId, dicQDUnmatchedResult)

        mode = "定额"
        '获取定额计算结果
        dicCycleCalcResult = _autoDataPreparation.GetCalculationResult(False)

        '执行定额规则
        Dim dicDEUnmatchedResult As Dictionary(Of String, List(Of DataResluts)) = Nothing
        ApplyByMode(mode, dicRuleData, dicCycleCalcResult, dicDefaultQDDE, qddeId, resultId, dicDEUnmatchedResult)
        ' The ByRef outputs are assigned only at the end. A pass that returned at ApplyByMode's
        ' guard, for example because it had no calculation results, hands back Nothing for its
        ' dictionary.
        dicUnmatchedQD = dicQDUnmatchedResult
        dicUnmatchedDE = dicDEUnmatchedResult
        Return Not _saveFailed


    End Function


    ''' <summary>
    ''' 按照清单或者定额模式，执行规则套定额，并返回未匹配的计算结果
    ''' </summary>
    ''' <param name="mode"></param>
    Private Sub ApplyByMode(mode As String, dicRuleData As Dictionary(Of Integer, Dictionary(Of Integer, RuleData)), dicQDCalculationResult As Dictionary(Of Integer, Dictionary(Of String, List(Of DataResluts))), dicQDDEResult As Dictionary(Of String, Dictionary(Of String, List(Of AutoQDDEData))), ByRef qddeId As Integer, ByRef resultId As Integer, ByRef dicUnmatchedResult As Dictionary(Of String, List(Of DataResluts)))

        ' Any missing or empty input ends the pass with nothing saved. dicUnmatchedResult is then
        ' never assigned, which is why the caller receives Nothing for that pass.
        If dicRuleData Is Nothing OrElse dicRuleData.Count = 0 OrElse dicQDCalculationResult Is Nothing OrElse dicQDCalculationResult.Count = 0 OrElse dicQDDEResult Is Nothing OrElse dicQDDEResult.Count = 0 Then Return

        '获取当前楼层的定额
        Dim dicFloorQDDEResult As New Dictionary(Of Integer, Dictionary(Of String, List(Of AutoQDDEData)))
        ' dicFloorQDDEResult holds, for each matching rule id, the catalogue item lists keyed by
        ' bill key. dicInstanceQDDEResult is the inner dictionary of the rule currently being
        ' handled.
        Dim dicInstanceQDDEResult As Dictionary(Of String, List(Of AutoQDDEData)) = Nothing

        '获取当前楼层自动套定额后的列表
        Dim dicFloorCalcResult As New Dictionary(Of Integer, List(Of DataResluts))
        ' lstResult points into dicFloorCalcResult, which collects for each rule id every result,
        ' or its copy, that the rule accepted. A result that passes two rules appears in both
        ' lists.
        Dim lstResult As List(Of DataResluts) = Nothing

        '获取所有未匹配的计算结果
        dicUnmatchedResult = New Dictionary(Of String, List(Of DataResluts))
        ' lstUnmatchedResult is the list for the current group inside dicUnmatchedResult. Every
        ' group of the results dictionary gets an entry, even when all of its results match, so
        ' the caller can find empty lists.
        Dim lstUnmatchedResult As List(Of DataResluts) = Nothing

        ' dicKey is declared as String while the results and rule dictionaries are keyed by
        ' Integer. Each key therefore goes through Visual Basic's implicit conversion, both when
        ' it is read here and when it is used for the lookups below.
        For Each dicKey As String In dicQDCalculationResult.Keys

            If dicUnmatchedResult.ContainsKey(dicKey) Then
                lstUnmatchedResult = dicUnmatchedResult(dicKey)
            Else
                lstUnmatchedResult = New List(Of DataResluts)
                dicUnmatchedResult.Add(dicKey, lstUnmatchedResult)
            End If

            ' Only rules filed under the same group key as the results are tried. A group with no
            ' rules sends all of its results to the unmatched list in the Else branch.
            If dicRuleData.ContainsKey(dicKey) Then
                Dim dicQDRuleData As Dictionary(Of Integer, RuleData) = dicRuleData(dicKey)

                Dim dicQDCalRes As Dictionary(Of String, List(Of DataResluts)) = dicQDCalculationResult(dicKey)

                ' strQDKey is the bill key of the results dictionary. The same key text selects
                ' the catalogue items under a rule in dicQDDEResult, so both dictionaries must use
                ' matching keys.
                For Each strQDKey As String In dicQDCalRes.Keys

                    Dim lstCalRes As List(Of DataResluts) = dicQDCalRes(strQDKey)

                    ' A Nothing list under a bill key is skipped, and none of its results is
                    ' counted as unmatched.
                    If lstCalRes IsNot Nothing Then
                        '该符号在每次遇到规则时，清零一次
                        Dim bIsUseQDDX As Boolean = False
                        Dim bIsUseKey As String = ""
                        Dim bIsUseValue As String = ""

                        For Each resQD As DataResluts In lstCalRes

                            '循环计算结果，如果匹配上该计算结果，则附加一个清单定额，否则跳过该清单定额
                            Dim isResQDApplied As Boolean = False

                            ' The remark carries further attributes of the result as text. It is
                            ' parsed into dicCalRes so that rules can refer to those attributes by
                            ' name.
                            Dim remark As String = resQD.remark '"层数≆16∈楼层归属∈全部∑墙新构件《中风井井外墙》"
                            ' dicCalRes is the attribute set every rule is checked against. The
                            ' floor and the component name go in first, and later duplicate keys
                            ' are dropped, so a remark entry with either of these keys cannot
                            ' replace them.
                            Dim dicCalRes As New Dictionary(Of String, String)
                            If Not dicCalRes.ContainsKey("楼层归属") Then dicCalRes.Add("楼层归属", resQD.floorfrom)
                            If Not dicCalRes.ContainsKey("构件名称") Then dicCalRes.Add("构件名称", resQD.Gj_name)
                            If Not String.IsNullOrWhiteSpace(remark) Then
                                ' The remark is a ∑-separated list of key∈value pairs: "A∈x∑B∈y"
                                ' gives A→x and B→y. Segments without ∈ are skipped. The
                                ' key is the text before the first ∈ and the value is everything
                                ' after it, so a value may itself contain ∈.
                                Dim allKeyValues As String() = remark.Split("∑")
                                For Each strKeyValue As String In allKeyValues
                                    If String.IsNullOrWhiteSpace(strKeyValue) OrElse strKeyValue.IndexOf("∈") < 0 Then
                                        Continue For
                                    End If
                                    Dim key As String = strKeyValue.Substring(0, strKeyValue.IndexOf("∈"))
                                    Dim value As String = strKeyValue.Substring(strKeyValue.IndexOf("∈") + 1)
                                    ' A key repeated in the remark keeps its first value. For
                                    ' example, "材质∈C30∑材质∈C35" yields 材质→C30.
                                    If Not dicCalRes.ContainsKey(key) Then dicCalRes.Add(key, value)
                                Next
                            End If

                            ' Reset for each result, so a copy with a substituted value is made
                            ' only when the current result passes a rule that used a Revit
                            ' parameter.
                            bIsUseQDDX = False
                            bIsUseKey = ""
                            bIsUseValue = ""

                            If dicCalRes.Count > 0 Then
                                ' Every rule in the group is tried against this result, and the
                                ' loop does not stop at the first pass, so one result can be
                                ' attached under several rule ids.
                                For Each rd As RuleData In dicQDRuleData.Values
                                    ' A rule's ruleValue is a ∑-separated list of parts of the
                                    ' form key∈condition∈value, and the rule passes only if every
                                    ' well-formed part passes. For example, "构件名称∈包含∈墙∑楼层归属∈=∈地上"
                                    ' needs a name containing 墙 and a numeric floor that is not
                                    ' negative. For the floor key the condition piece is not
                                    ' consulted.
                                    Dim allKeyValues As String() = rd.ruleValue.Split("∑")

                                    ' b starts True, and each failing part sets it to False and
                                    ' leaves the part loop. A rule whose parts are all malformed
                                    ' therefore passes every result.
                                    Dim b As Boolean = True
                                    bIsUseQDDX = False

                                    Dim dicRuleValue As New Dictionary(Of String, RuleValue)

                                    If allKeyValues IsNot Nothing AndAlso allKeyValues.Length > 0 Then
                                        For Each rdRule As String In allKeyValues

                                            Dim oneRule As String() = rdRule.Split("∈")

                                            ' Parts that do not split into exactly three pieces
                                            ' are skipped rather than failing the rule. A part
                                            ' whose value itself contains ∈ is therefore ignored.
                                            If oneRule.Length <> 3 Then Continue For
                                            Dim key As String = oneRule(0)
                                            Dim condition As String = oneRule(1)
                                            Dim value As String = oneRule(2)

                                            ' A Revit参数 part names an attribute in its value. If
                                            ' the result has that attribute, the part turns into a
                                            ' test of the attribute's value against itself, so
                                            ' with a plain value = passes while < and <> fail, and
                                            ' the value is kept for the copy saved below. If the
                                            ' attribute is missing, the key stays Revit参数 and the
                                            ' part fails at the next check, unless the result has
                                            ' an attribute literally named that.
                                            If key = "Revit参数" OrElse key = "revit参数" Then

                                                If dicCalRes.ContainsKey(value) Then
                                                    key = value
                                                    value = dicCalRes(key)
                                                    bIsUseQDDX = True
                                                    bIsUseKey = key
                                                    bIsUseValue = value
                                                End If

                                            End If


                                            ' An attribute the rule names but the result lacks
                                            ' fails the whole rule.
                                            If Not dicCalRes.ContainsKey(key) Then
                                                b = False
                                                Exit For
                                            End If

                                            Dim calResValue As String = dicCalRes(key)

                                            ' For the floor key the condition piece is ignored,
                                            ' and the value alone chooses the test applied to the
                                            ' result's floor text.
                                            If key = "楼层归属" Then
                                                Select Case value
                                                    ' 全部 accepts any floor, including empty or
                                                    ' non-numeric floor text.
                                                    Case "全部"
                                                        Continue For
                                                    ' 首层 accepts only numeric floor text that equals 1.
                                                    ' The text is compared with the number 1 through
                                                    ' implicit conversion.
                                                    Case "首层"
                                                        If Not IsNumeric(calResValue) OrElse calResValue <> 1 Then
                                                            b = False
                                                            Exit For
                                                        End If
                                                    ' 非首层 rejects only a numeric floor equal to 1, so
                                                    ' empty or non-numeric floor text passes.
                                                    Case "非首层"
                                                        If Not IsDBNull(calResValue) Then
                                                            If IsNumeric(calResValue) AndAlso CDbl(calResValue) = 1 Then
                                                                b = False
                                                                Exit For
                                                            End If
                                                        Else
                                                            b = False
                                                            Exit For
                                                        End If
                                                    ' 地上 needs numeric floor text that is not negative
                                                    ' after CInt, so floor 0 passes.
                                                    Case "地上"
                                                        If Not IsDBNull(calResValue) AndAlso IsNumeric(calResValue) Then
                                                            If CInt(calResValue) < 0 Then
                                                                b = False
                                                                Exit For
                                                            End If
                                                        Else
                                                            b = False
                                                            Exit For
                                                        End If
                                                    ' 地下 needs numeric floor text that is not above 0
                                                    ' after CInt, so floor 0 passes here as well as
                                                    ' under 地上.
                                                    Case "地下"
                                                        If Not IsDBNull(calResValue) AndAlso IsNumeric(calResValue) Then
                                                            If CInt(calResValue) > 0 Then
                                                                b = False
                                                                Exit For
                                                            End If
                                                        Else
                                                            b = False
                                                            Exit For
                                                        End If
                                                    ' For any other value, a numeric value must equal
                                                    ' the floor after CInt on both sides. A value with /
                                                    ' or ~ lists the accepted floors, and any other text
                                                    ' fails the part.
                                                    Case Else
                                                        '三种情况：
                                                        'IsDBNull(value)
                                                        'IsNumeric(value)
                                                        '其他(不支持)
                                                        If IsDBNull(value) Then
                                                            '如果规则为空，默认为不计算该条规则
                                                            b = False
                                                            Exit For

                                                        ElseIf IsNumeric(value) Then
                                                            ' Both sides go through CInt, so non-numeric floor
                                                            ' text raises an InvalidCastException here rather
                                                            ' than simply failing the part.
                                                            If CInt(calResValue) <> CInt(value) Then
                                                                b = False
                                                                Exit For
                                                            End If
                                                        Else
                                                            ' b1 stays True until some listed piece covers the
                                                            ' floor. For example, "-2~-1/5" splits into "-2~-1"
                                                            ' and "5": floor -1 falls in the range and passes,
                                                            ' floor 5 equals the second piece, and floor 3
                                                            ' matches neither and fails the rule.
                                                            If value.Contains("/") OrElse value.Contains("~") Then
                                                                Dim b1 As Boolean = True
                                                                Dim arrmyStrSplit As String() = value.Split("/")
                                                                For Each strSplit As String In arrmyStrSplit

                                                                    If Not IsDBNull(strSplit) AndAlso IsNumeric(strSplit) Then
                                                                        If CInt(calResValue) = CInt(strSplit) Then
                                                                            b1 = False
                                                                            Exit For
                                                                        End If
                                                                    ElseIf strSplit.Contains("~") Then
                                                                        'N~M的范围，如果不在范围内，默认不匹配，如果在，则匹配
                                                                        Dim arrNtoM As String() = strSplit.Split("~")
                                                                        ' The range bounds are converted implicitly from the
                                                                        ' text on each side of ~, and both ends are
                                                                        ' inclusive. A range whose start is above its end
                                                                        ' matches nothing, because the loop below then runs
                                                                        ' zero times.
                                                                        Dim nBegin As Integer = arrNtoM(0)
                                                                        Dim mEnd As Integer = arrNtoM(1)

                                                                        For I As Integer = nBegin To mEnd
                                                                            If CInt(calResValue) = I Then
                                                                                b1 = False
                                                                                Exit For
                                                                            End If
                                                                        Next

                                                                        If Not b1 Then
                                                                            Exit For
                                                                        End If
                                                                    End If
                                                                Next
                                                                If b1 Then
                                                                    b = False
                                                                    Exit For
                                                                End If
                                                            Else
                                                                ' A non-numeric floor value without / or ~ fails the
                                                                ' floor test.
                                                                b = False
                                                                Exit For
                                                            End If
                                                        End If
                                                End Select
                                            Else

                                                ' All other keys are tested by condition. A
                                                ' condition text that matches no Case leaves the
                                                ' part passing.
                                                Select Case condition
                                                    Case "包含"
                                                        ' An empty attribute fails 包含 before any piece is
                                                        ' checked.
                                                        If calResValue = "" Then
                                                            b = False
                                                            Exit For
                                                        End If

                                                        ' A value with / or ; is read left to right as
                                                        ' pieces joined by / (or) and ; (and), with no
                                                        ' precedence: each operator combines the result so
                                                        ' far with the next piece. For example, with
                                                        ' attribute "C30混凝土" and value "C25/C30;混凝土", C25
                                                        ' gives False, /C30 makes it False OrElse True =
                                                        ' True, and ;混凝土 gives True AndAlso True = True, so
                                                        ' the part passes.
                                                        If value.Contains(";") OrElse value.Contains("/") Then
                                                            Dim bRes As Boolean
                                                            Dim tmpOneRule As String = ""
                                                            Dim lastOperate As String = ""
                                                            For I As Integer = 0 To value.Length - 1
                                                                Dim c As String = value(I)
                                                                If c = "/" OrElse c = ";" Then
                                                                    If lastOperate = "" Then
                                                                        bRes = calResValue.Contains(tmpOneRule)
                                                                    ElseIf lastOperate = "/" Then
                                                                        bRes = bRes OrElse calResValue.Contains(tmpOneRule)
                                                                    ElseIf lastOperate = ";" Then
                                                                        bRes = bRes AndAlso calResValue.Contains(tmpOneRule)
                                                                    End If
                                                                    lastOperate = c
                                                                    tmpOneRule = ""
                                                                Else
                                                                    tmpOneRule += c
                                                                End If
                                                            Next
                                                            ' The last piece has no operator after it, so it is
                                                            ' combined here using the operator that came before
                                                            ' it. An empty last piece, such as one left by a
                                                            ' trailing /, counts as contained, because every
                                                            ' string contains the empty string.
                                                            If lastOperate = "" Then
                                                                bRes = calResValue.Contains(tmpOneRule)
                                                            ElseIf lastOperate = "/" Then
                                                                bRes = bRes OrElse calResValue.Contains(tmpOneRule)
                                                            ElseIf lastOperate = ";" Then
                                                                bRes = bRes AndAlso calResValue.Contains(tmpOneRule)
                                                            End If
                                                            If Not bRes Then
                                                                b = False
                                                                Exit For
                                                            End If
                                                        Else
                                                            ' A plain value is a substring test, so 墙 also
                                                            ' matches 外墙.
                                                            If Not calResValue.Contains(value) Then
                                                                b = False
                                                                Exit For
                                                            End If
                                                        End If


                                                    ' 不包含 reads a composite value the same way with each
                                                    ' piece negated. "A;B" passes only when neither A
                                                    ' nor B occurs, and "A/B" passes when at least one
                                                    ' of them is absent. An empty attribute fails here
                                                    ' as well.
                                                    Case "不包含"
                                                        If calResValue = "" Then
                                                            b = False
                                                            Exit For
                                                        End If

                                                        If value.Contains(";") OrElse value.Contains("/") Then
                                                            Dim bRes As Boolean
                                                            Dim tmpOneRule As String = ""
                                                            Dim lastOperate As String = ""
                                                            For I As Integer = 0 To value.Length - 1
                                                                Dim c As String = value(I)
                                                                If c = "/" OrElse c = ";" Then
                                                                    If lastOperate = "" Then
                                                                        bRes = Not calResValue.Contains(tmpOneRule)
                                                                    ElseIf lastOperate = "/" Then
                                                                        bRes = bRes OrElse Not calResValue.Contains(tmpOneRule)
                                                                    ElseIf lastOperate = ";" Then
                                                                        bRes = bRes AndAlso Not calResValue.Contains(tmpOneRule)
                                                                    End If
                                                                    lastOperate = c
                                                                    tmpOneRule = ""
                                                                Else
                                                                    tmpOneRule += c
                                                                End If
                                                            Next
                                                            If lastOperate = "" Then
                                                                bRes = Not calResValue.Contains(tmpOneRule)
                                                            ElseIf lastOperate = "/" Then
                                                                bRes = bRes OrElse Not calResValue.Contains(tmpOneRule)
                                                            ElseIf lastOperate = ";" Then
                                                                bRes = bRes AndAlso Not calResValue.Contains(tmpOneRule)
                                                            End If
                                                            If Not bRes Then
                                                                b = False
                                                                Exit For
                                                            End If
                                                        Else
                                                            ' A plain value fails the part when it occurs
                                                            ' anywhere in the attribute.
                                                            If calResValue.Contains(value) Then
                                                                b = False
                                                                Exit For
                                                            End If
                                                        End If

                                                    ' = first compares the whole strings, and only when
                                                    ' they differ is a value with / or ; split into
                                                    ' pieces, each compared with the entire attribute.
                                                    ' For example, "C25/C30" accepts "C30", while
                                                    ' "C25;C30" can pass only through the whole-string
                                                    ' check.
                                                    Case "=", "等于"
                                                        If value = calResValue Then

                                                        Else
                                                            If value.Contains(";") OrElse value.Contains("/") Then
                                                                Dim bRes As Boolean
                                                                Dim tmpOneRule As String = ""
                                                                Dim lastOperate As String = ""
                                                                For I As Integer = 0 To value.Length - 1
                                                                    Dim c As String = value(I)
                                                                    If c = "/" OrElse c = ";" Then
                                                                        If lastOperate = "" Then
                                                                            bRes = (calResValue = tmpOneRule)
                                                                        ElseIf lastOperate = "/" Then
                                                                            bRes = bRes OrElse (calResValue = tmpOneRule)
                                                                        ElseIf lastOperate = ";" Then
                                                                            bRes = bRes AndAlso (calResValue = tmpOneRule)
                                                                        End If
                                                                        lastOperate = c
                                                                        tmpOneRule = ""
                                                                    Else
                                                                        tmpOneRule += c
                                                                    End If
                                                                Next
                                                                If lastOperate = "" Then
                                                                    bRes = (calResValue = tmpOneRule)
                                                                ElseIf lastOperate = "/" Then
                                                                    bRes = bRes OrElse (calResValue = tmpOneRule)
                                                                ElseIf lastOperate = ";" Then
                                                                    bRes = bRes AndAlso (calResValue = tmpOneRule)
                                                                End If
                                                                If Not bRes Then
                                                                    b = False
                                                                    Exit For
                                                                End If
                                                            Else
                                                                ' A plain value that differs from the attribute
                                                                ' fails the part.
                                                                b = False
                                                                Exit For
                                                            End If

                                                        End If

                                                    ' The numeric conditions need non-empty numeric
                                                    ' attribute text, or the part fails. A numeric value
                                                    ' is compared through CDbl on both sides. A value
                                                    ' with / or ; is split as for 包含, and each piece
                                                    ' goes through CDbl, so the pieces must be numeric
                                                    ' text. For example, attribute 250 with value
                                                    ' "200;300" reads as 250<200 and 250<300, which
                                                    ' fails.
                                                    Case "<", "小于"
                                                        If calResValue <> "" AndAlso IsNumeric(calResValue) Then
                                                            '小于<
                                                            If IsNumeric(value) Then
                                                                If CDbl(calResValue) >= CDbl(value) Then
                                                                    b = False
                                                                    Exit For
                                                                End If
                                                            Else
                                                                If value.Contains(";") OrElse value.Contains("/") Then
                                                                    Dim bRes As Boolean
                                                                    Dim tmpOneRule As String = ""
                                                                    Dim lastOperate As String = ""
                                                                    For I As Integer = 0 To value.Length - 1
                                                                        Dim c As String = value(I)
                                                                        If c = "/" OrElse c = ";" Then
                                                                            If lastOperate = "" Then
                                                                                bRes = (CDbl(calResValue) < CDbl(tmpOneRule))
                                                                            ElseIf lastOperate = "/" Then
                                                                                bRes = bRes OrElse (CDbl(calResValue) < CDbl(tmpOneRule))
                                                                            ElseIf lastOperate = ";" Then
                                                                                bRes = bRes AndAlso (CDbl(calResValue) < CDbl(tmpOneRule))
                                                                            End If
                                                                            lastOperate = c
                                                                            tmpOneRule = ""
                                                                        Else
                                                                            tmpOneRule += c
                                                                        End If
                                                                    Next
                                                                    If lastOperate = "" Then
                                                                        bRes = (CDbl(calResValue) < CDbl(tmpOneRule))
                                                                    ElseIf lastOperate = "/" Then
                                                                        bRes = bRes OrElse (CDbl(calResValue) < CDbl(tmpOneRule))
                                                                    ElseIf lastOperate = ";" Then
                                                                        bRes = bRes AndAlso (CDbl(calResValue) < CDbl(tmpOneRule))
                                                                    End If
                                                                    If Not bRes Then
                                                                        b = False
                                                                        Exit For
                                                                    End If
                                                                Else
                                                                    ' A value that is neither numeric nor composite
                                                                    ' fails the part.
                                                                    b = False
                                                                    Exit For
                                                                End If
                                                            End If
                                                        Else
                                                            b = False
                                                            Exit For
                                                        End If

                                                    ' > mirrors <, so an attribute equal to the value
                                                    ' fails: 200 with value 200 is rejected. The value
                                                    ' "100/300" reads as 200>100 or 200>300 and passes.
                                                    Case ">", "大于"
                                                        If calResValue <> "" AndAlso IsNumeric(calResValue) Then
                                                            '大于>
                                                            If IsNumeric(value) Then
                                                                If CDbl(calResValue) <= CDbl(value) Then
                                                                    b = False
                                                                    Exit For
                                                                End If
                                                            Else

                                                                If value.Contains(";") OrElse value.Contains("/") Then
                                                                    Dim bRes As Boolean
                                                                    Dim tmpOneRule As String = ""
                                                                    Dim lastOperate As String = ""
                                                                    For I As Integer = 0 To value.Length - 1
                                                                        Dim c As String = value(I)
                                                                        If c = "/" OrElse c = ";" Then
                                                                            If lastOperate = "" Then
                                                                                bRes = (CDbl(calResValue) > CDbl(tmpOneRule))
                                                                            ElseIf lastOperate = "/" Then
                                                                                bRes = bRes OrElse (CDbl(calResValue) > CDbl(tmpOneRule))
                                                                            ElseIf lastOperate = ";" Then
                                                                                bRes = bRes AndAlso (CDbl(calResValue) > CDbl(tmpOneRule))
                                                                            End If
                                                                            lastOperate = c
                                                                            tmpOneRule = ""
                                                                        Else
                                                                            tmpOneRule += c
                                                                        End If
                                                                    Next
                                                                    If lastOperate = "" Then
                                                                        bRes = (CDbl(calResValue) > CDbl(tmpOneRule))
                                                                    ElseIf lastOperate = "/" Then
                                                                        bRes = bRes OrElse (CDbl(calResValue) > CDbl(tmpOneRule))
                                                                    ElseIf lastOperate = ";" Then
                                                                        bRes = bRes AndAlso (CDbl(calResValue) > CDbl(tmpOneRule))
                                                                    End If
                                                                    If Not bRes Then
                                                                        b = False
                                                                        Exit For
                                                                    End If
                                                                Else
                                                                    b = False
                                                                    Exit For
                                                                End If
                                                            End If
                                                        Else
                                                            b = False
                                                            Exit For
                                                        End If

                                                    ' >= rejects only attributes strictly below the
                                                    ' value, so an attribute equal to the value passes.
                                                    Case ">=", "大于等于"
                                                        If calResValue <> "" AndAlso IsNumeric(calResValue) Then
                                                            '大于等于>=
                                                            If IsNumeric(value) Then
                                                                If CDbl(calResValue) < CDbl(value) Then
                                                                    b = False
                                                                    Exit For
                                                                End If
                                                            Else
                                                                If value.Contains(";") OrElse value.Contains("/") Then
                                                                    Dim bRes As Boolean
                                                                    Dim tmpOneRule As String = ""
                                                                    Dim lastOperate As String = ""
                                                                    For I As Integer = 0 To value.Length - 1
                                                                        Dim c As String = value(I)
                                                                        If c = "/" OrElse c = ";" Then
                                                                            If lastOperate = "" Then
                                                                                bRes = (CDbl(calResValue) >= CDbl(tmpOneRule))
                                                                            ElseIf lastOperate = "/" Then
                                                                                bRes = bRes OrElse (CDbl(calResValue) >= CDbl(tmpOneRule))
                                                                            ElseIf lastOperate = ";" Then
                                                                                bRes = bRes AndAlso (CDbl(calResValue) >= CDbl(tmpOneRule))
                                                                            End If
                                                                            lastOperate = c
                                                                            tmpOneRule = ""
                                                                        Else
                                                                            tmpOneRule += c
                                                                        End If
                                                                    Next
                                                                    If lastOperate = "" Then
                                                                        bRes = (CDbl(calResValue) >= CDbl(tmpOneRule))
                                                                    ElseIf lastOperate = "/" Then
                                                                        bRes = bRes OrElse (CDbl(calResValue) >= CDbl(tmpOneRule))
                                                                    ElseIf lastOperate = ";" Then
                                                                        bRes = bRes AndAlso (CDbl(calResValue) >= CDbl(tmpOneRule))
                                                                    End If
                                                                    If Not bRes Then
                                                                        b = False
                                                                        Exit For
                                                                    End If
                                                                Else
                                                                    b = False
                                                                    Exit For
                                                                End If
                                                            End If
                                                        Else
                                                            b = False
                                                            Exit For
                                                        End If

                                                    ' <= rejects only attributes strictly above the
                                                    ' value. With the composite value "100/200", an
                                                    ' attribute of 150 passes through the second piece.
                                                    Case "<=", "小于等于"
                                                        If calResValue <> "" AndAlso IsNumeric(calResValue) Then
                                                            '小于等于<=
                                                            If IsNumeric(value) Then
                                                                If CDbl(calResValue) > CDbl(value) Then
                                                                    b = False
                                                                    Exit For
                                                                End If
                                                            Else
                                                                If value.Contains(";") OrElse value.Contains("/") Then
                                                                    Dim bRes As Boolean
                                                                    Dim tmpOneRule As String = ""
                                                                    Dim lastOperate As String = ""
                                                                    For I As Integer = 0 To value.Length - 1
                                                                        Dim c As String = value(I)
                                                                        If c = "/" OrElse c = ";" Then
                                                                            If lastOperate = "" Then
                                                                                bRes = (CDbl(calResValue) <= CDbl(tmpOneRule))
                                                                            ElseIf lastOperate = "/" Then
                                                                                bRes = bRes OrElse (CDbl(calResValue) <= CDbl(tmpOneRule))
                                                                            ElseIf lastOperate = ";" Then
                                                                                bRes = bRes AndAlso (CDbl(calResValue) <= CDbl(tmpOneRule))
                                                                            End If
                                                                            lastOperate = c
                                                                            tmpOneRule = ""
                                                                        Else
                                                                            tmpOneRule += c
                                                                        End If
                                                                    Next
                                                                    If lastOperate = "" Then
                                                                        bRes = (CDbl(calResValue) <= CDbl(tmpOneRule))
                                                                    ElseIf lastOperate = "/" Then
                                                                        bRes = bRes OrElse (CDbl(calResValue) <= CDbl(tmpOneRule))
                                                                    ElseIf lastOperate = ";" Then
                                                                        bRes = bRes AndAlso (CDbl(calResValue) <= CDbl(tmpOneRule))
                                                                    End If
                                                                    If Not bRes Then
                                                                        b = False
                                                                        Exit For
                                                                    End If
                                                                Else
                                                                    b = False
                                                                    Exit For
                                                                End If
                                                            End If
                                                        Else
                                                            b = False
                                                            Exit For
                                                        End If

                                                    ' With a composite value, each piece is compared as
                                                    ' a whole string. A plain value is compared the same
                                                    ' way, so <> with "DN" rejects "DN" but not "DN50".
                                                    Case "<>", "不等于"
                                                        If calResValue = "" Then
                                                            b = False
                                                            Exit For
                                                        End If

                                                        ' For example, the value "DN15;DN20" passes any
                                                        ' attribute other than those two exact strings.
                                                        ' "DN15/DN20" passes every non-empty attribute,
                                                        ' because the attribute cannot equal both pieces.
                                                        If value.Contains(";") OrElse value.Contains("/") Then
                                                            Dim bRes As Boolean
                                                            Dim tmpOneRule As String = ""
                                                            Dim lastOperate As String = ""
                                                            For I As Integer = 0 To value.Length - 1
                                                                Dim c As String = value(I)
                                                                If c = "/" OrElse c = ";" Then
                                                                    If lastOperate = "" Then
                                                                        bRes = (calResValue <> tmpOneRule)
                                                                    ElseIf lastOperate = "/" Then
                                                                        bRes = bRes OrElse (calResValue <> tmpOneRule)
                                                                    ElseIf lastOperate = ";" Then
                                                                        bRes = bRes AndAlso (calResValue <> tmpOneRule)
                                                                    End If
                                                                    lastOperate = c
                                                                    tmpOneRule = ""
                                                                Else
                                                                    tmpOneRule += c
                                                                End If
                                                            Next
                                                            If lastOperate = "" Then
                                                                bRes = (calResValue <> tmpOneRule)
                                                            ElseIf lastOperate = "/" Then
                                                                bRes = bRes OrElse (calResValue <> tmpOneRule)
                                                            ElseIf lastOperate = ";" Then
                                                                bRes = bRes AndAlso (calResValue <> tmpOneRule)
                                                            End If
                                                            If Not bRes Then
                                                                b = False
                                                                Exit For
                                                            End If
                                                        Else
                                                            If calResValue = value Then
                                                                b = False
                                                                Exit For
                                                            End If
                                                        End If

                                                End Select
                                            End If
                                        Next


                                    Else
                                        b = False
                                    End If

                                    '如果该条规则计算通过，则附加定额
                                    If b Then


                                        ' A passing rule attaches items only if the catalogue has
                                        ' an entry for its id. A rule without one leaves the
                                        ' result unmatched unless another rule claims it. The
                                        ' Integer id is looked up in the String-keyed catalogue
                                        ' through implicit conversion.
                                        Dim iRuleId As Integer = rd.id

                                        If dicQDDEResult.ContainsKey(iRuleId) Then
                                            Dim qddeData As Dictionary(Of String, List(Of AutoQDDEData)) = dicQDDEResult(iRuleId)

                                            ' Items come from the rule's entry for the current
                                            ' bill key. If that key is absent, nothing is queued
                                            ' under it, but the result is still recorded for the
                                            ' rule below and counted as applied.
                                            If qddeData.ContainsKey(strQDKey) Then
                                                Dim qddeList As List(Of AutoQDDEData) = qddeData(strQDKey)

                                                '将一行定额附加到清单之后
                                                If dicFloorQDDEResult.ContainsKey(iRuleId) Then
                                                    dicInstanceQDDEResult = dicFloorQDDEResult(iRuleId)
                                                Else
                                                    '需要区分开清单定额的情况
                                                    dicInstanceQDDEResult = New Dictionary(Of String, List(Of AutoQDDEData))
                                                    dicFloorQDDEResult.Add(iRuleId, dicInstanceQDDEResult)
                                                End If
                                                ' Only the first list for a bill key is stored for
                                                ' each rule. Later matches under the same key would
                                                ' bring the same list, since it comes from the same
                                                ' catalogue entry.
                                                If Not dicInstanceQDDEResult.ContainsKey(strQDKey) Then
                                                    dicInstanceQDDEResult.Add(strQDKey, qddeList)
                                                End If
                                            End If
                                            If dicFloorCalcResult.ContainsKey(iRuleId) Then
                                                lstResult = dicFloorCalcResult(iRuleId)
                                            Else
                                                lstResult = New List(Of DataResluts)
                                                dicFloorCalcResult.Add(iRuleId, lstResult)
                                            End If

                                            ' When the rule used a Revit parameter, a deep copy of
                                            ' the result is saved with result replaced by that
                                            ' parameter's value. The original object, which later
                                            ' rules still test and which may land in the unmatched
                                            ' list, keeps its computed value.
                                            If bIsUseQDDX Then
                                                Dim tmpResQD As DataResluts = ObjectDeepCopy.XmlDeepCopy(Of DataResluts)(resQD)
                                                tmpResQD.result = bIsUseValue
                                                lstResult.Add(tmpResQD)
                                            Else
                                                lstResult.Add(resQD)
                                            End If
                                            bIsUseQDDX = False


                                            If Not isResQDApplied Then
                                                isResQDApplied = True
                                            End If
                                        End If

                                    End If

                                Next
                            End If

                            ' A result that no rule with catalogue items claimed is flagged
                            ' matched = False and added to its group's unmatched list. tmpResQD is
                            ' the same object as resQD, so the flag is visible through both the
                            ' results dictionary and the list.
                            If Not isResQDApplied Then
                                Dim tmpResQD As DataResluts = resQD
                                resQD.matched = False
                                lstUnmatchedResult.Add(tmpResQD)
                            End If
                        Next
                    End If

                Next
            Else
                '此处因为清单没有自动化套定额条件，则将所有计算结果设置为未匹配的计算结果
                Dim dicFloorCalRes As Dictionary(Of String, List(Of DataResluts)) = dicQDCalculationResult(dicKey)

                ' With no rules for the group, every result under every bill key is flagged and
                ' listed as unmatched.
                For Each lstFloorCalRes As List(Of DataResluts) In dicFloorCalRes.Values
                    For Each resQD As DataResluts In lstFloorCalRes
                        Dim tmpResQD As DataResluts = resQD
                        resQD.matched = False
                        lstUnmatchedResult.Add(tmpResQD)
                    Next
                Next

            End If
        Next

        ' Rows are written once per pass, after every group has been evaluated. If results matched
        ' but none of their bill keys had catalogue entries, dicFloorQDDEResult is empty and
        ' nothing is saved.
        If dicFloorQDDEResult.Count > 0 AndAlso dicFloorCalcResult.Count > 0 Then
            SaveData(mode, dicFloorQDDEResult, dicFloorCalcResult, qddeId, resultId)
        End If

    End Sub

    ''' <summary>
    ''' Writes one pass's matches. For each rule id, each accepted result is looked up by its
    ''' countitem among the bill keys stored for that rule. Each catalogue item under that key with
    ''' the current mode and the result's countitem produces one pub_cpt_item_detail row and one
    ''' ins_compute_result row, linked through qddeId. A result whose countitem is not among the
    ''' stored keys writes nothing.
    ''' </summary>
    Private Sub SaveData(mode As String, dicInstanceQDDEResult As Dictionary(Of Integer, Dictionary(Of String, List(Of AutoQDDEData))), dicCalcResult As Dictionary(Of Integer, List(Of DataResluts)), ByRef qddeId As Integer, ByRef resultId As Integer)
        If dicInstanceQDDEResult Is Nothing OrElse dicInstanceQDDEResult.Count = 0 OrElse dicCalcResult Is Nothing OrElse dicCalcResult.Count = 0 Then Return
        Dim dicQDDEByQDKey As Dictionary(Of String, List(Of AutoQDDEData)) = Nothing
        Dim strSql As String = ""

        For Each rId As Integer In dicInstanceQDDEResult.Keys
            dicQDDEByQDKey = dicInstanceQDDEResult(rId)
            If dicQDDEByQDKey IsNot Nothing AndAlso dicQDDEByQDKey.Count > 0 Then
                If dicCalcResult.ContainsKey(rId) Then
                    Dim lstResult As List(Of DataResluts) = dicCalcResult(rId)
                    If lstResult IsNot Nothing AndAlso lstResult.Count > 0 Then

                        For Each resQD As DataResluts In lstResult
                            ' The keys were stored under the bill key of the results dictionary
                            ' but are looked up by countitem, so a result writes rows only when
                            ' the two agree.
                            If dicQDDEByQDKey.ContainsKey(resQD.countitem) Then
                                Dim lstQDDE As List(Of AutoQDDEData) = dicQDDEByQDKey(resQD.countitem)
                                For Each itemDetail As AutoQDDEData In lstQDDE

                                    '2023-09-04 此处如果是定额，并且定额代码是清单做法，视为清单定额，那么清单不添加，而定额添加
                                    If itemDetail.prop <> mode Then Continue For

                                    '2023-09-07 此处需要判断定额代码不能为空
                                    '定额代码为空时，如果添加了定额，工程量会与清单不一样
                                    If resQD.countitem <> itemDetail.countitem Then
                                        ' Together with the prop check, this keeps only items of
                                        ' the current mode (清单 or 定额) that belong to the result's
                                        ' countitem. Because prop can equal only one mode, the
                                        ' bill pass and the quota pass never write the same
                                        ' catalogue item.
                                        Continue For
                                    End If

                                    '2023-09-15添加定额自增ID
                                    qddeId = itemDetail.id

                                    '添加到清单/定额表
                                    strSql = String.Format("insert into pub_cpt_item_detail([id],[PID],[parent_id],[qd_no],[qd_name],[qd_dw],[countitem],[property],[addstr],[calcrule],[express],[orderId]) values({0},{1},'{2}','{3}','{4}','{5}','{6}','{7}','{8}','{9}','{10}',{11})", qddeId, rId, SqlText(itemDetail.parent_id), SqlText(itemDetail.qd_no), SqlText(itemDetail.qd_name), SqlText(itemDetail.qd_dw), SqlText(itemDetail.countitem), SqlText(itemDetail.prop), SqlText(itemDetail.addstr), SqlText(itemDetail.calcrule), SqlText(itemDetail.express), qddeId)
                                    ' The item row uses the catalogue id both as id and as
                                    ' orderId, with the rule id as PID, and its text values are
                                    ' quoted through SqlText. SQLParameters is cleared before
                                    ' executing, because this command carries all of its values
                                    ' inline.
                                    _projDb.SQLParameters.Clear()
                                    ' A failed insert only sets the flag, and the result row below
                                    ' is still attempted.
                                    If Not _projDb.ExecuteSQLCommand(strSql, True, "") Then
                                        _saveFailed = True
                                    End If
                                    ' No column list is given, so the 16 values must follow the
                                    ' table's column order. The sixth value is TQD and cptclass
                                    ' joined by |. floorfrom and floorto go through CInt, result
                                    ' is quoted through SqlText, and fno, fid, pfid and ps_orderid
                                    ' are inlined unquoted, so each must already be numeric text.
                                    ' The last column receives an empty string.
                                    strSql = String.Format("insert into ins_compute_result values({0},{1},{2},{3},'{4}','{5}',{6},{7},'{8}','{9}','{10}','{11}',{12},{13},'{14}','{15}')", resultId, qddeId, CInt(resQD.floorfrom), CInt(resQD.floorto), SqlText(resQD.papername), SqlText(String.Format("{0}|{1}", resQD.TQD, resQD.cptclass)), resQD.fno, resQD.fid, SqlText(resQD.Gj_name), SqlText(resQD.position), SqlText(resQD.formula), SqlText(resQD.result), resQD.pfid, resQD.ps_orderid, SqlText(resQD.remark), "")
                                    If Not _projDb.ExecuteSQLCommand(strSql, True, "") Then
                                        _saveFailed = True
                                    End If
                                    ' resultId advances once for each pair of rows, whether or not
                                    ' the inserts succeeded, and carries into the next pass
                                    ' through the ByRef parameter.
                                    resultId += 1
                                Next
                            End If
                        Next
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Doubles each single quote so the text can sit between quotes in the SQL built above; for
    ''' example, 3'x becomes 3''x. Convert.ToString turns Nothing into an empty string, so a missing
    ''' member is written as ''.
    ''' </summary>
    Private Shared Function SqlText(value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Collects, per key, the results whose matched flag is False. The loop variable is an Integer
    ''' while the dictionary is keyed by String, so every key goes through implicit conversion. A
    ''' Nothing or empty input gives Nothing rather than an empty dictionary.
    ''' </summary>
    Private Function GetUnMatchedResult(dicQDDECalculationResult As Dictionary(Of String, List(Of DataResluts))) As Dictionary(Of String, List(Of DataResluts))
        If dicQDDECalculationResult Is Nothing OrElse dicQDDECalculationResult.Count = 0 Then Return Nothing
        Dim dicUnMatchedResult As New Dictionary(Of String, List(Of DataResluts))
        Dim lstUnMappedResult As List(Of DataResluts) = Nothing
        For Each floorid As Integer In dicQDDECalculationResult.Keys
            If dicUnMatchedResult.ContainsKey(floorid) Then
                lstUnMappedResult = dicUnMatchedResult(floorid)
            Else
                lstUnMappedResult = New List(Of DataResluts)
                dicUnMatchedResult.Add(floorid, lstUnMappedResult)
            End If
            For Each rd As DataResluts In dicQDDECalculationResult(floorid)
                If Not rd.matched Then
                    lstUnMappedResult.Add(rd)
                End If
            Next
        Next
        Return dicUnMatchedResult
    End Function

    ''' <summary>
    ''' Builds a display table of unmatched results. The input keys are read as class ids from
    ''' pub_cpt_class, whose typename fills the type column. The 序号 numbering starts at 1 and runs
    ''' across all classes in the dictionary's enumeration order.
    ''' </summary>
    Private Function FillUnMatchedDatatable(dicQDDECalculationResult As Dictionary(Of Integer, List(Of DataResluts))) As DataTable
        If dicQDDECalculationResult Is Nothing OrElse dicQDDECalculationResult.Count = 0 Then Return Nothing
        Dim dt As New DataTable
        Dim col As New DataColumn
        ' There are nine text columns, and the values in Rows.Add below must follow this order.
        dt.Columns.Add("序号")
        dt.Columns.Add("构件类型")
        dt.Columns.Add("构件ID")
        dt.Columns.Add("所属楼层号")
        dt.Columns.Add("构件名称")
        dt.Columns.Add("构件位置")
        dt.Columns.Add("表达式")
        dt.Columns.Add("计算结果")
        dt.Columns.Add("构件特征内容")

        Dim strSql As String = "select id,typename from pub_cpt_class"
        Dim dsClass As DataSet = Nothing
        _projDb.SQLParameters.Clear()
        ' Returns Nothing when the class query fails or yields no rows, so the caller gets no
        ' table rather than an empty one. The short-circuiting OrElse means the dataset is read
        ' only after the query reports success.
        If Not _projDb.QueryInterfacePara(strSql, dsClass, "") OrElse dsClass.Tables.Count = 0 OrElse dsClass.Tables(0).Rows.Count = 0 Then
            Return Nothing
        End If
        Dim dicClassName As New Dictionary(Of Integer, String)

        For Each dtrClass As DataRow In dsClass.Tables(0).Rows
            ' Rows with a null id are skipped, and a repeated id keeps its first typename.
            If IsDBNull(dtrClass("id")) Then Continue For
            If Not dicClassName.ContainsKey(dtrClass("id")) Then dicClassName.Add(dtrClass("id"), dtrClass("typename"))
        Next

        Dim lstRes As List(Of DataResluts) = Nothing
        Dim index As Integer = 1
        For Each floorindex As Integer In dicQDDECalculationResult.Keys
            ' Results whose key has no class entry are left out of the table entirely.
            If Not dicClassName.ContainsKey(floorindex) Then Continue For
            Dim strClassName As String = dicClassName(floorindex)
            lstRes = dicQDDECalculationResult(floorindex)
            If lstRes IsNot Nothing AndAlso lstRes.Count > 0 Then

                For Each dkr As DataResluts In lstRes
                    ' Only results flagged matched = False become rows, so ApplyByMode's flagging
                    ' must have run on these same objects for them to appear.
                    If Not dkr.matched Then
                        dt.Rows.Add(index, strClassName, dkr.Gj_id, dkr.floorfrom, dkr.Gj_name, dkr.position, dkr.formula, dkr.result, dkr.remark)
                        index += 1
                    End If
                Next

            End If
        Next
        Return dt
    End Function

End Class
