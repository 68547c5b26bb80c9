' Turns the quantity items configured for the current element type into output rows for bill (QD)
' and norm (DE) results, and builds range labels from angle thresholds. Both GetQDResult overloads
' walk floorParam.item(CurRec.type) and match each item by countItemname in the result collections
' they are given. For each match they build curValue's remark, pid and name from curEle, run the
' stored CalcResult against curEle, copy its fields into curValue and emit a row. Rows go through
' AppendRow or AppendRowNew, which take no arguments, so curValue must be fully set before each
' call. GetBigBiasInstanceRemark reads semicolon-separated thresholds from one CalcCondition and
' appends a label to a remark owned by the caller.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports ElevationLib.MemoryProperDataClass
Imports CptLib.PublicModule
Imports CadLib.PublicModule
Imports RevitLib.PublicModule
Imports RevitLib.RevitDBOClass
Partial Public Class BaseGraphy
#Region "声明变量"
#End Region
    ''' <summary>
    ''' 计算清单定额的工程量
    ''' </summary>
    ''' <param name="colQDItemResult">清单结果</param>
    ''' <remarks></remarks>
    Public Sub GetQDResult(ByVal colQDItemResult As Collection)
        ' Created once per call and passed to every IsCalcCurCountItem check in the loop, so
        ' whatever that check records there covers all items of this element but nothing beyond
        ' this call.
        Dim colTQDCalcedItemid As New Collection
        '这里是清单计算
        If floorParam.item.Contains(CurRec.type) Then
            ' Items are handled in the order of this per-type collection, and each item yields at
            ' most one row.
            Dim curColCountitem As Collection = floorParam.item(CurRec.type)
            For Each objproperRec As CptLib.FloorCountItemClass In curColCountitem
                ' Items whose name is not a key of colQDItemResult are skipped and produce no row;
                ' VB Collection key lookups ignore case.
                If colQDItemResult.Contains(objproperRec.countItemname) Then
                    QDDEorZDY = Mode.QDDE
                    ' Remark is cleared first because every later step only appends to it; without
                    ' this it would carry text from the previous item.
                    curValue.remark = ""
                    '只判断是否为图元，如果是组就只判断门窗及柱子，三维封闭的计算量不考虑识别组的情况
                    If TypeOf curEle Is Group OrElse IsDecorateOrDoorWindow(ElevationLib.MemoryProperDataClass.CurType) Then
                        Dim strFamilyName As String = ""
                        ' A group always takes the family name parameter of its type. Any other
                        ' element takes its type name, and only when isDecorateDoorWindowAmount is
                        ' set.
                        If TypeOf curEle Is Group Then
                            '在这里加入识别组内族名称对应的类型名称
                            strFamilyName = GetProperValue(m_doc.GetElement(curEle.GetTypeId), m_doc, CST_STR_familyName)
                        Else
                            '在这里加入单个门窗识别组内族名称对应的类型名
                            If isDecorateDoorWindowAmount Then

                                ' Uses the type element's Name rather than its family name
                                ' parameter.
                                strFamilyName = m_doc.GetElement(curEle.GetTypeId).Name
                            End If

                        End If
                        ' Each text piece has its commas replaced with CST_STR_period before it
                        ' enters the remark, and the family or type name is followed by
                        ' CST_STR_Semicolon. For example, "A,B" becomes "A" & CST_STR_period & "B"
                        ' & CST_STR_Semicolon.
                        If Not (strFamilyName Is Nothing OrElse strFamilyName.Length = 0) Then
                            strFamilyName = strFamilyName.Replace(CST_STR_comma, CST_STR_period)
                            curValue.remark += strFamilyName + CST_STR_Semicolon
                        End If
                        Dim getRemarkString As String = GetRemarkAndNote(curEle)
                        If Not (getRemarkString Is Nothing OrElse getRemarkString.Length = 0) Then
                            getRemarkString = getRemarkString.Replace(CST_STR_comma, CST_STR_period)
                            curValue.remark += getRemarkString
                        End If
                    Else
                        ' An element that is neither a group nor of a decorate, door or window
                        ' type gets only its own remark and note text.
                        Dim getRemarkString As String = GetRemarkAndNote(curEle)
                        If Not (getRemarkString Is Nothing OrElse getRemarkString.Length = 0) Then
                            getRemarkString = getRemarkString.Replace(CST_STR_comma, CST_STR_period)
                            curValue.remark += getRemarkString
                        End If
                    End If


                    ' pid and name are set before the quantity check, so rows appended on the
                    ' rejected path below still carry this item's id and name. When cptName is
                    ' empty, name keeps its previous value.
                    curValue.pid = objproperRec.countItemid
                    Dim strName As String = objproperRec.cptName
                    If Not (strName Is Nothing OrElse strName.Length = 0) Then
                        strName = strName.Replace(CST_STR_comma, CST_STR_period)
                        curValue.name = strName
                    End If
                    ' An entry is either a nested Collection of CalcResult objects keyed by
                    ' countItemid or a single CalcResult. In the nested form, nothing is appended
                    ' when the item's id is not a key.
                    If TypeOf colQDItemResult.Item(objproperRec.countItemname) Is Collection Then
                        Dim colQDCalcResult As Collection = colQDItemResult.Item(objproperRec.countItemname)
                        If Not colQDCalcResult Is Nothing AndAlso colQDCalcResult.Count <> 0 Then
                            Dim colCountitem As Collection = colQDItemResult.Item(objproperRec.countItemname)
                            If colCountitem Is Nothing OrElse colCountitem.Count = 0 Then
                                AppendRow()
                                Continue For
                            End If
                            If colCountitem.Contains(objproperRec.countItemid) Then
                                Dim calcresult = CType(colCountitem.Item(objproperRec.countItemid), CptLib.CalcResult)
                                '计算表达式
                                If Not calcresult.Calc(curEle, objproperRec.countItemname) Then CalcLogClass.CalcError(curEle, objproperRec.countItemname)
                                ' A failed Calc is only logged, and processing goes on with
                                ' whatever result the CalcResult then holds.
                                Dim result As Double = calcresult.result
                                '判断工程量是否为0
                                If Not IsCalcCurCountItem(curValue.pid, result, colTQDCalcedItemid) Then
                                    ' When IsCalcCurCountItem rejects the quantity, a row is still
                                    ' appended but none of this result's fields are copied, so
                                    ' TQD, formula, result and the rest keep their earlier values
                                    ' on curValue.
                                    AppendRow()
                                    Continue For
                                End If
                                curValue.TQD = calcresult.TQD
                                ' The result's own remark is added after the element remark built
                                ' above, not in place of it.
                                curValue.remark += calcresult.remark
                                curValue.formula = calcresult.formula          'formula
                                curValue.result = calcresult.result            'result    
                                curValue.pfid = calcresult.pfid                'pfid
                                curValue.col3DCheckDedContent = calcresult.col3DCheckDedContent
                                curValue.col3DCheckAddContent = calcresult.col3DCheckAddContent
                                curValue.checkHost = calcresult.checkHost


                                ' prop is only set here, never cleared: a DE item whose name
                                ' contains PredeterminedClass.接头个数 marks the row as CST_DE, and
                                ' any other item leaves prop as it was.
                                If objproperRec.countItemname.Contains(PredeterminedClass.接头个数) AndAlso objproperRec.qdOrDe = CST_DE Then
                                    curValue.prop = CST_DE
                                End If

                                AppendRow()
                            End If
                        End If
                    Else
                        ' Single-result form: the CalcResult is used whatever the item's id, and
                        ' this path always ends in exactly one appended row.
                        Dim calcresult = CType(colQDItemResult.Item(objproperRec.countItemname), CptLib.CalcResult)
                        If Not calcresult.Calc(curEle, objproperRec.countItemname) Then CalcLogClass.CalcError(curEle, objproperRec.countItemname)
                        Dim result As Double = calcresult.result
                        '判断工程量是否为0
                        If Not IsCalcCurCountItem(curValue.pid, result, colTQDCalcedItemid) Then
                            AppendRow()
                            Continue For
                        End If
                        Dim objCalcResult As CptLib.CalcResult = CType(colQDItemResult.Item(objproperRec.countItemname), CptLib.CalcResult)
                        curValue.TQD = objCalcResult.TQD
                        curValue.remark += objCalcResult.remark
                        curValue.formula = objCalcResult.formula          'formula
                        curValue.result = objCalcResult.result            'result    
                        curValue.pfid = objCalcResult.pfid                'pfid
                        curValue.checkHost = objCalcResult.checkHost
                        curValue.col3DCheckDedContent = objCalcResult.col3DCheckDedContent
                        curValue.col3DCheckAddContent = objCalcResult.col3DCheckAddContent
                        If objproperRec.countItemname.Contains(PredeterminedClass.接头个数) AndAlso objproperRec.qdOrDe = CST_DE Then
                            curValue.prop = CST_DE
                        End If
                        AppendRow()

                    End If

                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 计算定额的工程量
    ''' </summary>
    ''' <param name="colQDItemResult"></param>
    ''' <remarks></remarks>
    Public Sub GetQDResult(ByVal colDEItemResult As Collection, ByVal colQDItemResult As Collection)
        ' Same flow as the one-collection overload, except that each item picks its source
        ' collection by qdOrDe, nested results are keyed by a prefixed id, characteristic is also
        ' copied, and rows go through AppendRowNew.
        Dim colTQDCalcedItemid As New Collection
        '这里是清单计算
        If floorParam.item.Contains(CurRec.type) Then
            Dim curColCountitem As Collection = floorParam.item(CurRec.type)
            For Each objproperRec As CptLib.FloorCountItemClass In curColCountitem
                Dim colCurRangCalcItem As Collection = Nothing '计算的范围
                Dim strCalcRangePrefix As String = "" '计算的范围
                ' A CST_DE item reads colDEItemResult and looks up CST_STRING_QD joined to its id;
                ' any other item reads colQDItemResult with CST_STRING_DE. For example, a DE item
                ' with id 12 looks for key CST_STRING_QD & "12" in the nested collection.
                If objproperRec.qdOrDe = CST_DE Then
                    colCurRangCalcItem = colDEItemResult
                    strCalcRangePrefix = CST_STRING_QD & objproperRec.countItemid   '根据定额序号确定计算范围
                Else
                    colCurRangCalcItem = colQDItemResult
                    strCalcRangePrefix = CST_STRING_DE & objproperRec.countItemid '根据定额序号确定计算范围
                End If
                ' The collection chosen for this item must not be Nothing, since Contains is
                ' called on it directly.
                If colCurRangCalcItem.Contains(objproperRec.countItemname) Then
                    QDDEorZDY = Mode.QDDE
                    curValue.remark = ""
                    '只判断是否为图元，如果是组就只判断门窗及柱子，三维封闭的计算量不考虑识别组的情况
                    If TypeOf curEle Is Group OrElse IsDecorateOrDoorWindow(ElevationLib.MemoryProperDataClass.CurType) Then
                        Dim strFamilyName As String = ""
                        If TypeOf curEle Is Group Then
                            '在这里加入识别组内族名称对应的类型名称
                            strFamilyName = GetProperValue(m_doc.GetElement(curEle.GetTypeId), m_doc, CST_STR_familyName)
                        Else
                            '在这里加入单个门窗识别组内族名称对应的类型名
                            If isDecorateDoorWindowAmount Then

                                strFamilyName = m_doc.GetElement(curEle.GetTypeId).Name
                            End If

                        End If
                        If Not (strFamilyName Is Nothing OrElse strFamilyName.Length = 0) Then
                            strFamilyName = strFamilyName.Replace(CST_STR_comma, CST_STR_period)
                            curValue.remark += strFamilyName + CST_STR_Semicolon
                        End If
                        Dim getRemarkString As String = GetRemarkAndNote(curEle)
                        If Not (getRemarkString Is Nothing OrElse getRemarkString.Length = 0) Then
                            getRemarkString = getRemarkString.Replace(CST_STR_comma, CST_STR_period)
                            curValue.remark += getRemarkString
                        End If
                    Else
                        Dim getRemarkString As String = GetRemarkAndNote(curEle)
                        If Not (getRemarkString Is Nothing OrElse getRemarkString.Length = 0) Then
                            getRemarkString = getRemarkString.Replace(CST_STR_comma, CST_STR_period)
                            curValue.remark += getRemarkString
                        End If
                    End If


                    curValue.pid = objproperRec.countItemid
                    Dim strName As String = objproperRec.cptName
                    If Not (strName Is Nothing OrElse strName.Length = 0) Then
                        strName = strName.Replace(CST_STR_comma, CST_STR_period)
                        curValue.name = strName
                    End If

                    If TypeOf colCurRangCalcItem.Item(objproperRec.countItemname) Is Collection Then
                        Dim colCurRangCalcResult As Collection = colCurRangCalcItem.Item(objproperRec.countItemname)
                        If Not colCurRangCalcResult Is Nothing AndAlso colCurRangCalcResult.Count <> 0 Then
                            Dim colCountitem As Collection = colCurRangCalcResult
                            If colCountitem Is Nothing OrElse colCountitem.Count = 0 Then
                                AppendRowNew()
                                Continue For
                            End If
                            ' Unlike the first overload, the nested lookup uses strCalcRangePrefix
                            ' rather than the bare countItemid.
                            If colCountitem.Contains(strCalcRangePrefix) Then
                                Dim calcresult = CType(colCountitem.Item(strCalcRangePrefix), CptLib.CalcResult)
                                '计算表达式
                                If Not calcresult.Calc(curEle, objproperRec.countItemname) Then CalcLogClass.CalcError(curEle, objproperRec.countItemname)
                                Dim result As Double = calcresult.result
                                '判断工程量是否为0
                                If Not IsCalcCurCountItem(curValue.pid, result, colTQDCalcedItemid) Then
                                    ' A rejected quantity still adds a row, with none of this
                                    ' result's fields copied, characteristic included.
                                    AppendRowNew()
                                    Continue For
                                End If
                                curValue.TQD = calcresult.TQD
                                curValue.remark += calcresult.remark
                                curValue.formula = calcresult.formula          'formula
                                curValue.result = calcresult.result            'result    
                                curValue.pfid = calcresult.pfid                'pfid
                                curValue.col3DCheckDedContent = calcresult.col3DCheckDedContent
                                curValue.col3DCheckAddContent = calcresult.col3DCheckAddContent
                                curValue.checkHost = calcresult.checkHost
                                ' Only this overload copies characteristic.
                                curValue.characteristic = calcresult.characteristic


                                If objproperRec.countItemname.Contains(PredeterminedClass.接头个数) AndAlso objproperRec.qdOrDe = CST_DE Then
                                    curValue.prop = CST_DE
                                End If

                                AppendRowNew()
                            End If
                        End If

                    Else
                        ' A single CalcResult applies whatever the prefix key would have been.
                        Dim calcresult = CType(colCurRangCalcItem.Item(objproperRec.countItemname), CptLib.CalcResult)
                        If Not calcresult.Calc(curEle, objproperRec.countItemname) Then CalcLogClass.CalcError(curEle, objproperRec.countItemname)
                        Dim result As Double = calcresult.result
                        '判断工程量是否为0
                        If Not IsCalcCurCountItem(curValue.pid, result, colTQDCalcedItemid) Then
                            AppendRowNew()
                            Continue For
                        End If
                        Dim objCalcResult As CptLib.CalcResult = CType(colCurRangCalcItem.Item(objproperRec.countItemname), CptLib.CalcResult)
                        curValue.TQD = objCalcResult.TQD
                        curValue.remark += objCalcResult.remark
                        curValue.formula = objCalcResult.formula          'formula
                        curValue.result = objCalcResult.result            'result    
                        curValue.pfid = objCalcResult.pfid                'pfid
                        curValue.checkHost = objCalcResult.checkHost
                        curValue.col3DCheckDedContent = objCalcResult.col3DCheckDedContent
                        curValue.col3DCheckAddContent = objCalcResult.col3DCheckAddContent
                        curValue.characteristic = objCalcResult.characteristic
                        If objproperRec.countItemname.Contains(PredeterminedClass.接头个数) AndAlso objproperRec.qdOrDe = CST_DE Then
                            curValue.prop = CST_DE
                        End If
                        AppendRowNew()

                    End If

                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the calcItem collection stored for classname, or a new empty Collection when the
    ''' name is empty or not a key, so callers can loop over the result without a Nothing check. A
    ''' Nothing classname throws at the Length test.
    ''' </summary>
    Public Function GetClassnameCount(ByVal classname As String) As Collection
        If classname.Length = 0 Then
            Return New Collection
        End If
        If floorParam.calcItem.Contains(classname) Then
            Return CType(floorParam.calcItem(classname), Collection)
        End If
        Return New Collection
    End Function
    ''' <summary>
    ''' True when there is no condition to use: the collection is Nothing or empty, or it holds
    ''' neither key1 nor key2. Either key being present is enough to return False.
    ''' </summary>
    Public Function IsRemarkConditionNothing(ByVal colCalcCondition As Collection, ByVal key1 As String, ByVal key2 As String) As Boolean
        If colCalcCondition Is Nothing OrElse colCalcCondition.Count = 0 Then
            Return True
        End If
        If Not colCalcCondition.Contains(key1) AndAlso Not colCalcCondition.Contains(key2) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Either appends one threshold label for ang to remark and returns True, or returns False with
    ''' remark unchanged; remark is never reset. Thresholds are compared with ang as numbers through
    ''' implicit string conversion, so each must be numeric text, listed in ascending order.
    ''' </summary>
    Public Function GetBigBiasInstanceRemark(ByVal key1 As String, ByVal key2 As String, ByVal colCalcCondition As Collection, ByVal ang As Double, ByRef remark As String) As Boolean
        If colCalcCondition Is Nothing OrElse colCalcCondition.Count = 0 Then Return False
        ' A zero or negative angle never produces a label.
        If ang > 0 Then
            ' Rounded to two decimals before any comparison, so 20.004 compares as 20.
            ang = Math.Round(ang, 2, MidpointRounding.AwayFromZero)
            Dim strCalcConditionValue As String = String.Empty
            Dim strCalcConditionArray As String() = Nothing
            ' A non-empty key1 always wins, and key2 is read only when key1 is empty. So a
            ' non-empty key1 that is missing from the collection leaves no thresholds, and the
            ' method returns False.
            If key1 <> "" Then
                If colCalcCondition.Contains(key1) Then
                    If CType(colCalcCondition.Item(key1), CptLib.CalcCondition).value.Length > 0 Then
                        strCalcConditionValue = CType(colCalcCondition.Item(key1), CptLib.CalcCondition).value
                        If strCalcConditionValue.Length > 0 Then
                            ' A value containing CST_STR_Semicolon_CN is split on the full-width
                            ' semicolon, otherwise on the ASCII one; a value that mixes both is
                            ' split on only one of them.
                            If strCalcConditionValue.Contains(CST_STR_Semicolon_CN) Then
                                strCalcConditionArray = strCalcConditionValue.Split("；"c)
                            Else
                                strCalcConditionArray = strCalcConditionValue.Split(";"c)
                            End If

                        Else
                            Return False
                        End If
                    End If
                End If
            ElseIf key2 <> "" Then
                If colCalcCondition.Contains(key2) Then
                    If CType(colCalcCondition.Item(key2), CptLib.CalcCondition).value.Length > 0 Then
                        strCalcConditionValue = CType(colCalcCondition.Item(key2), CptLib.CalcCondition).value
                        If strCalcConditionValue.Length > 0 Then
                            If strCalcConditionValue.Contains(CST_STR_Semicolon_CN) Then
                                strCalcConditionArray = strCalcConditionValue.Split("；"c)
                            Else
                                strCalcConditionArray = strCalcConditionValue.Split(";"c)
                            End If
                        Else
                            Return False
                        End If
                    End If
                End If
            End If
            If Not strCalcConditionArray Is Nothing AndAlso strCalcConditionArray.Length > 0 Then
                ' An angle at or below the first threshold gives False, so every later branch can
                ' assume ang is above it.
                If ang <= strCalcConditionArray(strCalcConditionArray.GetLowerBound(0)) Then
                    Return False
                ElseIf strCalcConditionArray.Length = 1 Then
                    ' With one threshold, for example "15" and ang 20, remark gains CST_STR_Bigger
                    ' & "15" & CST_STR_Semicolon.
                    If ang > strCalcConditionArray(0) Then
                        remark += CST_STR_Bigger + strCalcConditionArray(0) + CST_STR_Semicolon
                    Else
                        Return False
                    End If
                ElseIf strCalcConditionArray.Length = 2 Then
                    ' Two thresholds: an angle inside (first, second] gets a range label, and one
                    ' above the second gets CST_STR_Bigger with the second. For example, "10;20"
                    ' with ang 25 appends CST_STR_Bigger & "20" & CST_STR_Semicolon.
                    If ang > strCalcConditionArray(0) AndAlso ang <= strCalcConditionArray(1) Then    '取首个大于被比较值，小于第二个值的X组，
                        ' CInt(x) > x holds only when the text is a fraction that rounds upward,
                        ' for example "10.6" becoming 11; such a bound is written as the rounded
                        ' integer. If both bounds round up they are joined by CST_STR_10040, if
                        ' only the lower one does by CST_STR_100088, and otherwise by
                        ' CST_STR_40085.
                        If CInt(strCalcConditionArray(0)) > strCalcConditionArray(0) Then '减1
                            If CInt(strCalcConditionArray(1)) > strCalcConditionArray(1) Then
                                remark += CInt(strCalcConditionArray(0)) & CST_STR_10040 & CInt(strCalcConditionArray(1)) & CST_STR_Semicolon
                            Else
                                remark += CInt(strCalcConditionArray(0)) & CST_STR_100088 & strCalcConditionArray(1) + CST_STR_Semicolon
                            End If

                        Else
                            If CInt(strCalcConditionArray(1)) > strCalcConditionArray(1) Then
                                remark += strCalcConditionArray(0) & CST_STR_40085 & CInt(strCalcConditionArray(1)) & CST_STR_Semicolon
                            Else
                                remark += strCalcConditionArray(0) & CST_STR_40085 & strCalcConditionArray(1) + CST_STR_Semicolon
                            End If

                        End If
                    Else
                        If ang > strCalcConditionArray(strCalcConditionArray.GetUpperBound(0)) Then
                            remark += CST_STR_Bigger + strCalcConditionArray(strCalcConditionArray.GetUpperBound(0)) + CST_STR_Semicolon
                        Else
                            Return False
                        End If
                    End If
                Else    '当值界限大于两组时 取首个比这个值小，第二个大的组
                    Dim bIsFind As Boolean = False
                    Dim k As Integer = 0
                    ' Scans adjacent pairs (i, k = i + 1) and labels the first pair with arr(i) <
                    ' ang <= arr(k). For example, "10;20;30" with ang 25 stops at i = 1 and
                    ' appends "20" & CST_STR_40085 & "30" & CST_STR_Semicolon.
                    For i As Integer = 0 To strCalcConditionArray.Length - 2
                        k += 1
                        If ang > strCalcConditionArray(i) AndAlso ang <= strCalcConditionArray(k) Then
                            ' Applies the same rounding rule as the two-threshold case to each
                            ' bound of the matched pair.
                            If CInt(strCalcConditionArray(i)) > strCalcConditionArray(i) Then '减1
                                If CInt(strCalcConditionArray(k)) > strCalcConditionArray(k) Then
                                    remark += CInt(strCalcConditionArray(i)) & CST_STR_10040 & CInt(strCalcConditionArray(k)) & CST_STR_Semicolon
                                Else
                                    remark += CInt(strCalcConditionArray(i)) & CST_STR_100088 & strCalcConditionArray(k) + CST_STR_Semicolon
                                End If
                            Else
                                If CInt(strCalcConditionArray(k)) > strCalcConditionArray(k) Then '减1
                                    remark += strCalcConditionArray(i) & CST_STR_40085 & CInt(strCalcConditionArray(k)) & CST_STR_Semicolon
                                Else
                                    remark += strCalcConditionArray(i) & CST_STR_40085 & strCalcConditionArray(k) + CST_STR_Semicolon
                                End If

                            End If
                            bIsFind = True
                            Exit For
                        End If
                        If bIsFind Then
                            Exit For
                        End If
                    Next
                    ' The test reads bIsFind, so text the caller passed in does not decide
                    ' whether the above-last-threshold fallback runs.
                    If bIsFind Then
                        Return True
                    Else
                        ' No pair matched, so for ascending thresholds ang lies above the last
                        ' one; for example, ang 35 with "10;20;30" appends CST_STR_Bigger & "30".
                        ' With unordered thresholds ang can fall in no pair and still be at or
                        ' below the last, which gives False.
                        If ang > strCalcConditionArray(strCalcConditionArray.GetUpperBound(0)) Then
                            remark += CST_STR_Bigger + strCalcConditionArray(strCalcConditionArray.GetUpperBound(0)) + CST_STR_Semicolon
                        Else
                            Return False
                        End If
                    End If
                End If
            Else
                ' Reached when the chosen key is absent, its value is empty, or neither key is a
                ' non-empty string.
                Return False
            End If
            ' Reached only after one label was appended in the one- or two-threshold branches.
            Return True
        Else
            Return False
        End If
    End Function
End Class
