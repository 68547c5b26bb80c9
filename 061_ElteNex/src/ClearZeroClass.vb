''' <summary>
''' Cleans formula strings held in CountRecClass records and saves one floor range of records per
''' requested class through the shared g_db object. The string overload of ClearZero runs its steps
''' in a fixed order. ClearKZH drops standalone zeros and maps full-width brackets to ASCII.
''' ClearJss, helped by GetPresubStr and GetHZsubStr, removes a "+" together with the non-numeric
''' text beside it. IshaveKH turns curly quotes into parentheses for one more ClearJss pass, and
''' ClearKH unwraps brackets that hold only digits. The public entry points then add ClearJJH, and
''' the collection walker also adds ClearDoubleKH and a final strip of a leading "=". Records are
''' changed in place, so callers see cleaned formulas in their own collections.
''' </summary>
Public Class ClearZeroClass
    ''' <summary>
    ''' Walks three levels of nested Collections (result, then per-paper, then per-floor) down to
    ''' CountRecClass records and rewrites each record's formula in place. Nothing is saved here.
    ''' </summary>
    Public Sub ClearZero(ByRef resultCol As Collection)
        Dim rec As CountRecClass = Nothing
        Dim recFlCol As Collection

        For Each recPaperCol As Collection In resultCol
            For Each recFlCol In recPaperCol
                For Each rec In recFlCol
                    ' The string cleanup runs first so that ClearJJH can tidy the signs it leaves
                    ' behind. For example, "(0+5)" becomes "(+5)" in ClearZero, and ClearJJH then
                    ' turns it into "(5)".
                    rec.formula = ClearZero(rec.formula)

                    '链接函数格式修改
                    rec.formula = ClearJJH(rec.formula)
                    '后加（1+2)*(3+2)
                    rec.formula = ClearDoubleKH(rec.formula)

                    '等于0的公式去掉等于号
                    If rec.formula.Length > 0 Then
                        ' This strip is still needed after ClearZero. ClearZero only removes "="
                        ' when more than one character is left. For example, "=(0)" becomes "=()"
                        ' in ClearKZH and "=" in ClearKH, comes back as "=", and ends up empty
                        ' only here.
                        If rec.formula.Substring(0, 1) = "=" Then
                            rec.formula = rec.formula.Substring(1, rec.formula.Length - 1)
                        End If
                    End If

                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' For each class name, every record under that key is cleaned, including records from other
    ''' floors. Only records whose floorfrom and floorto both equal the arguments are passed on to
    ''' be saved. A name that is not a key of resultCol still gets a save call with Nothing, which
    ''' runs only the delete step for that class and floor range.
    ''' </summary>
    Public Sub InsertIns_compute_zdy_result(ByVal floorfrom As Integer, ByVal floorto As Integer, ByVal resultCol As Collection, ByVal classNames As ArrayList)
        Dim recFlCol As Collection
        Dim i As Integer = 0

        For i = 0 To classNames.Count - 1
            If resultCol.Contains(classNames(i)) Then
                recFlCol = resultCol(classNames(i))
                Dim resul As New ArrayList
                Dim rec1 As CountRecClass = Nothing
                Dim str As String = ""
                For Each rec1 In recFlCol
                    str = rec1.formula

                    ' This path applies only ClearZero and ClearJJH. It skips ClearDoubleKH and
                    ' the final "=" strip, so "=(0)" is stored here as "=".
                    str = ClearZero(str)

                    rec1.formula = ClearJJH(str)

                    ' The length check runs before the floor filter, so an over-long formula is
                    ' saved as this fixed message text and not as the formula.
                    If rec1.formula.Length > 500 Then
                        rec1.formula = "计算结果太长,被忽略"
                    End If

                    If rec1.floorfrom = floorfrom AndAlso rec1.floorto = floorto Then
                        resul.Add(rec1)
                    End If
                Next
                ' rec1 stays Nothing only when the class collection is empty. In that case no save
                ' call happens, so old rows for that class are not deleted either.
                If rec1 Is Nothing Then
                    Continue For
                End If

                ' The class name passed on is the cptClass of the last record visited, not
                ' classNames(i). The delete key therefore comes from the data. An empty resul (no
                ' floor match) still triggers the delete.
                SaveIns_compute_zdy_result(resul, floorfrom, floorto, rec1.cptClass)
            Else
                SaveIns_compute_zdy_result(Nothing, floorfrom, floorto, classNames(i))
            End If
        Next

    End Sub

    ''' <summary>
    ''' Deletes by class name and floor range, then inserts each record of resul. If the delete
    ''' command reports failure, the method returns before inserting anything. A Nothing resul means
    ''' delete only.
    ''' </summary>
    Private Sub SaveIns_compute_zdy_result(ByVal resul As ArrayList, ByVal floorfrom As Integer, ByVal floorto As Integer, ByVal className As String)

        Dim strSQL As String = ""

        '先删除
        strSQL = ""
        ' SQLParameters belongs to the shared g_db object and is positional. It is cleared before
        ' each command so that values from an earlier command are not sent again.
        g_db.SQLParameters.Clear()
        g_db.SQLParameters.Add(className)
        g_db.SQLParameters.Add(floorfrom)
        g_db.SQLParameters.Add(floorto)
        If g_db.ExecuteSQLCommand(strSQL, True, "") = False Then
            Exit Sub
        End If

        If resul Is Nothing Then
            Exit Sub
        End If

        Dim rec As CountRecClass
        For i As Integer = 0 To resul.Count - 1

            rec = resul(i) '记录

            ' In VB, comparing a String to Nothing with "=" is True for both Nothing and "". Each
            ' of these three fields therefore ends up as "" and never as Nothing before it is
            ' added as a parameter.
            If rec.paperName = Nothing Then
                rec.paperName = ""
            End If

            If rec.name = Nothing Then
                rec.name = ""
            End If

            If rec.position = Nothing Then
                rec.position = ""
            End If

            '再插入
            strSQL = ""

            ' The parameters are refilled for every record with 21 values in this fixed order.
            g_db.SQLParameters.Clear()
            g_db.SQLParameters.Add(rec.pid)
            g_db.SQLParameters.Add(rec.floorfrom)
            g_db.SQLParameters.Add(rec.floorto)
            g_db.SQLParameters.Add(rec.paperName)
            g_db.SQLParameters.Add(rec.cptClass)
            g_db.SQLParameters.Add(rec.fno)
            g_db.SQLParameters.Add(rec.fid)
            g_db.SQLParameters.Add(rec.name)
            g_db.SQLParameters.Add(rec.position)
            g_db.SQLParameters.Add(rec.formula)
            g_db.SQLParameters.Add(rec.result)
            g_db.SQLParameters.Add(rec.pfid)
            g_db.SQLParameters.Add(rec.OrderId)
            g_db.SQLParameters.Add(rec.remark)
            g_db.SQLParameters.Add(rec.TQD)
            g_db.SQLParameters.Add(rec.ProfessionalTypes)
            g_db.SQLParameters.Add(rec.SystemType)
            g_db.SQLParameters.Add(rec.LoopNumber)
            g_db.SQLParameters.Add(rec.qd_dw)
            g_db.SQLParameters.Add(rec.JssName)
            g_db.SQLParameters.Add(rec.PropertyValue)
            ' A failed insert is not acted on, and the loop goes on with the next record.
            If g_db.ExecuteSQLCommand(strSQL, True, "") = False Then
            End If

        Next
    End Sub
    ''' <summary>
    ''' The Char overload of Replace turns every apostrophe into a backtick, not just the first one.
    ''' </summary>
    Private Function Cleardyzf(ByVal str As String) As String
        Return str.Replace("'"c, "`"c)
    End Function

    ''' <summary>
    ''' Steps run in order: standalone zeros are removed, plus-sign pruning runs once, curly quotes
    ''' become parentheses, pruning runs again, and digit-only brackets are unwrapped. For example,
    ''' "=(12)" keeps its brackets through the early steps, becomes "=12" in ClearKH, and is
    ''' returned as "12".
    ''' </summary>
    Public Function ClearZero(ByVal str As String) As String
        '去掉括号里 大于0和小于0

        ClearKZH(str)

        ' By this point ClearKZH has dropped every "0" that is not part of a larger number and
        ' turned full-width brackets into ASCII ones.
        ClearL(str)

        ' IshaveKH replaces every curly quote on its first True call, so the next check returns
        ' False and this loop body runs at most once. The brackets it adds then block pruning next
        ' to them in the second ClearL pass.
        Do While IshaveKH(str)
            ClearL(str)
        Loop


        '去掉两边 三边 多余的括号
        ClearKH(str)

        ' A Nothing input passes each earlier step unchanged, because every step checks for null
        ' or empty first. It is returned here as "".
        If String.IsNullOrEmpty(str) Then
            Return ""
        End If

        ' The length guard means a lone "=" is returned as it is. The collection walker strips it
        ' later.
        If str.Length > 1 Then
            If str.Substring(0, 1) = "=" Then
                Return str.Substring(1, str.Length - 1)
            End If
        End If

        Return str
    End Function

    '去掉多余的括号(()) 
    '( (1+2) )
    '去掉最外层括号 
    '(1+2)+(3+4)
    Private Function ClearDoubleKH(ByVal str As String) As String

        ' kuohaoInfo is used as a stack of "(" positions. doubleKuohaoInfo receives an (open,
        ' close) pair each time a ")" is met. Inner pairs are stored before the pairs around them,
        ' and items are 1-based.
        Dim kuohaoInfo As New Collection
        Dim doubleKuohaoInfo As New Collection

        Dim i As Integer = 0
        Dim strValue As String = ""
        For i = 0 To str.Length - 1
            strValue = str.Substring(i, 1)
            If strValue = "(" Then
                kuohaoInfo.Add(i)
                Continue For
            End If

            If strValue = ")" Then
                ' Pops the most recent unmatched "(" so each ")" is paired with its nearest
                ' opener.
                Dim value As Integer = kuohaoInfo.Item(kuohaoInfo.Count)
                kuohaoInfo.Remove(kuohaoInfo.Count)

                doubleKuohaoInfo.Add(value)
                doubleKuohaoInfo.Add(i)
                Continue For
            End If
        Next


        If doubleKuohaoInfo.Count = 0 Then
            Return str
        End If

        ' Pairs are always added two at a time, so an odd count means the list is not in the
        ' expected form and the text is returned unchanged.
        If doubleKuohaoInfo.Count Mod 2 <> 0 Then '是奇数
            Return str
        End If

        Dim doubleKuohao As New Collection
        Dim first As Integer
        Dim second As Integer
        Dim third As Integer
        Dim fourth As Integer
        ' Compares each pair with the next one stored, which is the next pair to close. For
        ' "((1+2))" the list is [1,5,0,6]. When i=1, the closes 5 and 6 differ by 1 and the opens
        ' 1 and 0 differ by 1. The inner pair at 1 and 5 is marked for removal, giving "(1+2)".
        For i = 1 To doubleKuohaoInfo.Count - 2 Step 2
            first = doubleKuohaoInfo(i + 1)
            second = doubleKuohaoInfo(i + 3) 'second和first是相邻的

            If second - first = 1 Then
                third = doubleKuohaoInfo(i) 'third是第二个括号的第一个位置
                fourth = doubleKuohaoInfo(i + 2) 'fourth 是第二个括号的第二个位置

                If third - fourth = 1 Then '再判断是否相邻
                    ' Positions are stored as Collection keys, so the rebuild below can test them
                    ' with Contains. For "(((1)))", both inner pairs are marked in turn and "(1)"
                    ' is left, so one layer always stays.
                    doubleKuohao.Add(third, third)
                    doubleKuohao.Add(first, first)
                Else
                    '不相邻 继续
                    Continue For
                End If

            Else
                '不相邻 继续
                Continue For
            End If
        Next

        If doubleKuohao.Count > 0 Then

            Dim str2 As String = ""
            ' Rebuilds the string character by character, leaving out every marked bracket
            ' position.
            For i = 0 To str.Length - 1
                If doubleKuohao.Contains(i) Then
                    Continue For
                Else
                    str2 += str.Substring(i, 1)
                End If
            Next
            Return str2
        End If
        Return str

    End Function

    ''' <summary>
    ''' 去掉括号内的计算数值
    ''' </summary>
    ''' <param name="str"></param>
    ''' <remarks></remarks>
    Private Sub ClearKZH(ByRef str As String)
        ' In VB, comparing Nothing to "" is True, so a Nothing input also leaves here unchanged.
        If str = "" Then Exit Sub
        Dim restr As String = ""
        Dim substr As String = ""

        ' Builds a copy without any "0" that stands alone (not beside a digit or decimal point)
        ' and with full-width brackets mapped to ASCII.
        For i As Integer = 0 To str.Length - 1
            substr = str.Substring(i, 1)
            ' A "0" is dropped only when neither neighbour is a digit or a decimal point. For
            ' example, "(0+5)" becomes "(+5)", while "10" and "0.5" stay as they are.
            If substr = "0" AndAlso Not IsNumberPart(str, i - 1) AndAlso Not IsNumberPart(str, i + 1) Then '是零 不添加
                Continue For
            Else
                ' After this mapping, later steps only meet ASCII brackets, apart from those
                ' IshaveKH adds, which are also ASCII.
                If substr = "）" Then '是大于0数后面的右括号
                    substr = ")"
                ElseIf substr = "（" Then '是小于0数后面的左括号
                    substr = "("
                End If
            End If
            restr = restr & substr
        Next

        str = restr
    End Sub

    Private Function IsNumberPart(ByVal str As String, ByVal idx As Integer) As Boolean
        ' An index outside the string counts as not part of a number. A "0" at either end of the
        ' text is therefore judged by its one real neighbour only.
        Return idx >= 0 AndAlso idx < str.Length AndAlso (Char.IsDigit(str(idx)) OrElse str(idx) = "."c)
    End Function

    '清理无效的计算内容（数值）
    '去掉公式中多余的连接符+
    Private Sub ClearL(ByRef str As String)
        '不为空时才判断
        If Not String.IsNullOrEmpty(str) Then
            ' ClearJss rewrites str through ByRef, and ClearL adds only the empty check.
            ClearJss(str)
        End If
    End Sub

    ''' <summary>
    ''' 去掉连续的两个加号+
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks>例如 ++ +- -+ 只保留第一个加减号</remarks>
    Private Function ClearJJH(ByVal str As String) As String

        ' Only two kinds of "+" are dropped: one directly followed by "-", and one directly after
        ' "(". For example, "5+-3" becomes "5-3" and "(+5)" becomes "(5)". A "+" followed by
        ' another "+" is kept.
        Dim relstr As String = ""
        Dim substr As String = ""
        Dim tempstr As String = ""
        For i As Integer = 0 To str.Length - 1
            substr = str.Substring(i, 1)
            If substr = "+" Then
                ' At the last character there is nothing after it, so tempstr is "" and the "+" is
                ' judged only by the character before it.
                tempstr = If(i < str.Length - 1, str.Substring(i + 1, 1), "")
                If tempstr = "-" Then
                    Continue For
                Else
                    If i > 0 Then
                        Dim strPresub As String = str.Substring(i - 1, 1)
                        If strPresub = "(" Then
                            Continue For
                        Else
                            relstr = relstr & substr
                        End If
                    Else
                        relstr = relstr & substr
                    End If
                End If
            Else
                relstr = relstr & substr
            End If
        Next

        Return relstr
    End Function
    ''' <summary>
    ''' 去掉连续的括号 只保留括号内最外层
    ''' </summary>
    ''' <param name="str"></param>
    ''' <remarks>((1+2))+ ((1+2)) 例如只保留最外层的括号</remarks>
    Private Sub ClearKH(ByRef str As String)
        ' Unwraps a bracket whose content is only digits (full-width closers are collected too).
        ' For example, "(12)" becomes "12" and "()" disappears. "(1+2)" is left as it is.
        Dim relstr As String = ""
        If String.IsNullOrEmpty(str) Then
            Exit Sub
        End If
        Dim substr As String = ""
        Dim i As Integer = 0

        Dim substrinstr As String = ""
        For i = 0 To str.Length - 1 Step 1
            substr = str.Substring(i, 1)

            If substr = "(" Then
                substrinstr = "("
                ' Scans ahead from the opener. The first character that is not a digit, a
                ' full-width closer or ")" ends the scan. Only the "(" is emitted then, and the
                ' outer loop copies the inner text normally.
                For ii As Integer = i + 1 To str.Length - 1
                    If str.Substring(ii, 1) = "）" Then '加上右括号 零括号
                        substrinstr = substrinstr & str.Substring(ii, 1)
                        Continue For
                    End If
                    If IsNumeric(str.Substring(ii, 1)) Then '加上数字
                        substrinstr = substrinstr & str.Substring(ii, 1)
                        Continue For
                    End If
                    If str.Substring(ii, 1) = ")" Then '右括号   不能使用数组，负责报错
                        substrinstr = substrinstr.Substring(1, substrinstr.Length - 1)
                        ' Moves the outer index onto the closing bracket, so neither bracket is
                        ' copied. Only the collected digits go to the output.
                        i = ii
                        relstr = relstr & substrinstr
                        Exit For
                    Else
                        relstr = relstr & substr
                        Exit For
                    End If
                Next
            ElseIf substr = "（" Then
                ' Within ClearZero this full-width branch is not reached, because ClearKZH has
                ' already mapped full-width brackets to ASCII.
                substrinstr = "（"
                For ii As Integer = i + 1 To str.Length - 1
                    If str.Substring(ii, 1) = "）" Then '加上右括号 零括号
                        substrinstr = substrinstr & str.Substring(ii, 1)
                        Continue For
                    End If
                    If IsNumeric(str.Substring(ii, 1)) Then '加上数字
                        substrinstr = substrinstr & str.Substring(ii, 1)
                        Continue For
                    End If
                    If str.Substring(ii, 1) = "）" Then '右括号   不能使用数组，负责报错
                        substrinstr = substrinstr.Substring(1, substrinstr.Length - 1)
                        i = ii
                        relstr = relstr & substrinstr
                        Exit For
                    Else
                        relstr = relstr & substr
                        Exit For
                    End If
                Next
            Else
                relstr = relstr & substr
            End If
        Next

        str = relstr
    End Sub
    ''' <summary>
    ''' 添加特殊文本的括号 如右ctrl 翻篇 output
    ''' </summary>
    ''' <param name="str"></param>
    ''' <remarks></remarks>
    Private Sub AddTextKH(ByRef str As String)
        ' Wraps each run of plain text in full-width brackets and copies digits, operators and
        ' brackets as they are. For example, "2*ab+3" becomes "2*（ab）+3".
        Dim relstr As String = ""
        Dim substr As String = ""
        Dim substrinstr As String = ""
        Dim i As Integer = 0
        For i = 0 To str.Length - 1
            substr = str.Substring(i, 1)
            If substr = "）" Or substr = "(" Or substr = ")" Or substr = "（" Or substr = "）" Or substr = "+" Or substr = "-" Or substr = "*" Or substr = "/" Then
                relstr = relstr & substr
            Else
                If Not IsNumeric(substr) Then
                    ' A double-quoted span is copied whole, quotes included. The index then jumps
                    ' to the closing quote, so text inside quotes is never wrapped.
                    If substr = """" Then
                        substrinstr = substr
                        For ii As Integer = i + 1 To str.Length - 1
                            If str.Substring(ii, 1) = """" Then
                                substrinstr = substrinstr & str.Substring(ii, 1)
                                i = ii
                                relstr = relstr & substrinstr
                                Exit For
                            Else
                                substrinstr = substrinstr & str.Substring(ii, 1)
                            End If
                        Next
                    Else
                        ' The run starts with a full-width opener and ends at the first operator,
                        ' bracket or digit. That ending character is copied after the closer, and
                        ' the index jumps to it.
                        substrinstr = "（" & substr
                        For ii As Integer = i + 1 To str.Length - 1
                            Dim substr1 As String = str.Substring(ii, 1)
                            If substr1 = "（" Or substr1 = "(" Or substr1 = ")" Or substr1 = "（" Or substr1 = "）" Or substr1 = "+" Or substr1 = "-" Or substr1 = "*" Or substr1 = "/" Then
                                substrinstr = substrinstr & "）" & substr1
                                i = ii
                                relstr = relstr & substrinstr
                                Exit For
                            Else
                                If Not IsNumeric(substr1) Then
                                    substrinstr = substrinstr & substr1
                                Else
                                    substrinstr = substrinstr & "）" & substr1
                                    i = ii
                                    relstr = relstr & substrinstr
                                    Exit For
                                End If
                            End If
                        Next

                    End If
                Else
                    relstr = relstr & substr
                End If
            End If
        Next

        str = relstr
    End Sub
    ''' <summary>
    ''' 去掉假结果 加号前面的数字  空数字 +0 0+
    ''' </summary>
    ''' <param name="restr"></param>
    ''' <remarks>例如 空+谁都没有数值 0+1-0  1+2-0=3 ==》1+2</remarks>
    Private Sub ClearJss(ByRef restr As String)
        ' Rebuilds restr from a copy of the input. Every character except "+" is copied. Each "+"
        ' is either kept or removed together with neighbouring non-numeric text.
        Dim inputstr As String = restr
        restr = ""
        Dim presubstr As String = ""
        Dim substr As String = ""
        Dim hzsubstr As String = ""
        Dim JudgeString As String = ""
        For i As Integer = 0 To inputstr.Length - 1
            substr = inputstr.Substring(i, 1)
            If substr = "+" Then
                ' A leading "+" is kept before a digit or "（". Otherwise it is dropped. For
                ' example, "+a" becomes "a", because GetHZsubStr returns "" and the "a" is copied
                ' on the next pass.
                If i = 0 Then '是第一个需要判断后边的
                    If i < inputstr.Length - 1 Then '不是最后一个
                        JudgeString = inputstr.Substring(i + 1, 1)
                        If Not IsNumeric(JudgeString) Then
                            If Not JudgeString = "（" Then '后边不是数字 不 是左括号
                                hzsubstr = inputstr.Substring(i, inputstr.Length - i)
                                presubstr = GetHZsubStr(hzsubstr)
                                i = i + presubstr.Length
                            Else
                                restr = restr & substr
                            End If
                        Else
                            restr = restr & substr
                        End If
                    Else
                        ' Reached only when the whole input is a single "+", which gives "".
                        Exit For
                    End If
                Else
                    If i < inputstr.Length - 1 Then
                        Dim JudgeString0 As String = inputstr.Substring(i + 1, 1)
                        Dim JudgeString1 As String = If(restr.Length > 0, restr.Substring(restr.Length - 1, 1), "")
                        ' When the last character already emitted and the next input character are
                        ' both neither digits nor opening brackets, the term before the "+" is cut
                        ' from restr. Any "*" or "/" run after it is skipped. For example, "a+b"
                        ' becomes "b".
                        If (Not IsNumeric(JudgeString1)) AndAlso (Not JudgeString1 = "（") AndAlso (Not JudgeString1 = "(") Then
                            If (Not IsNumeric(JudgeString0)) AndAlso (Not JudgeString0 = "（") Then
                                JudgeString = restr & "+"
                                JudgeString1 = GetPresubStr(JudgeString)
                                restr = restr.Substring(0, restr.Length - JudgeString1.Length)
                                hzsubstr = inputstr.Substring(i, inputstr.Length - i)
                                presubstr = GetHZsubStr(hzsubstr)
                                ' Skips the characters GetHZsubStr returned. The loop's Next then
                                ' moves past the last of them.
                                i = i + presubstr.Length
                            Else
                                restr = restr & substr
                            End If
                        Else
                            restr = restr & substr
                        End If
                    Else
                        ' A trailing "+" after text removes that text together with the "+". For
                        ' example, "x-a+" becomes "x", because GetPresubStr returns "-a". A
                        ' trailing "+" in "5+" is kept.
                        If i = inputstr.Length - 1 Then '是最后一个
                            JudgeString = If(restr.Length > 0, restr.Substring(restr.Length - 1, 1), "")
                            If (Not IsNumeric(JudgeString)) AndAlso (Not JudgeString = "（") Then
                                JudgeString = restr & "+"
                                presubstr = GetPresubStr(JudgeString)
                                restr = restr.Substring(0, restr.Length - presubstr.Length)
                            Else
                                restr = restr & substr
                            End If
                        Else
                            Continue For
                        End If
                    End If
                End If
            Else
                restr = restr & substr
            End If
        Next
    End Sub
    '（2-1）
    ''' <summary>
    ''' 获得+号前面的一串不是数字的文字
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks>输入内容str结果就是resut</remarks>
    Private Function GetPresubStr(ByVal str As String) As String
        ' The caller always appends "+", so the character at Length-2 is the one just before that
        ' "+". Its result is the tail of str that the caller cuts off.
        Dim resut As String = ""
        If str = "" OrElse str.Length = 1 Then Return resut
        Dim firisplusorneg As String = str.Substring(str.Length - 2, 1)
        ' A "+" or "-" right before the "+" is returned alone, so the caller removes only that
        ' sign.
        If firisplusorneg = "+" Or firisplusorneg = "-" Then
            resut = firisplusorneg
            Return resut
        ElseIf firisplusorneg = "*" Then
            resut = resut & firisplusorneg
            Dim curstr As String = ""
            Dim counaddright As Integer = 0
            Dim counaddleft As Integer = 0
            ' Walks backwards with separate counters for full-width and ASCII closers. An opener
            ' with no matching closer ends the walk and is left out. A "+" or "-" at depth zero
            ' ends the walk but stays in the result.
            For i As Integer = 3 To str.Length
                curstr = str.Substring(str.Length - i, 1)
                resut = curstr & resut
                If curstr = "）" Then '右括号 添加
                    counaddright = counaddright + 1
                    Continue For
                End If

                If curstr = ")" Then '右括号英文
                    counaddleft = counaddleft + 1
                    Continue For
                End If

                If curstr = "（" Then '左括号
                    If counaddright = 0 Then
                        '不添加
                        resut = resut.Substring(1, resut.Length - 1)
                        '退出循环
                        Exit For
                    Else
                        counaddright = counaddright - 1
                        Continue For
                    End If
                End If

                If curstr = "(" Then '左括号英文
                    If counaddleft = 0 Then
                        '不添加
                        resut = resut.Substring(1, resut.Length - 1)
                        '退出循环
                        Exit For
                    Else
                        counaddleft = counaddleft - 1
                        Continue For
                    End If
                End If

                If curstr = "+" Or curstr = "-" Then
                    If counaddright = 0 AndAlso counaddleft = 0 Then
                        '结巴
                        Exit For
                    End If
                End If
            Next
        Else
            ' A bracket right before the "+" returns "", so nothing is cut.
            If Not (firisplusorneg = "(" Or firisplusorneg = ")" Or firisplusorneg = "（" Or firisplusorneg = "）") Then
                Dim curstr As String = ""
                ' Prepends characters until a bracket, which is left out, or a "+" or "-", which
                ' is kept. For example, "x-a+" gives "-a".
                For i As Integer = 2 To str.Length
                    curstr = str.Substring(str.Length - i, 1)
                    If curstr = "(" Or curstr = ")" Or curstr = "（" Or curstr = "）" Then
                        '结巴
                        Exit For
                    End If
                    If curstr = "+" Or curstr = "-" Then
                        resut = curstr & resut
                        '结巴
                        Exit For
                    End If
                    If curstr = "*" Then
                        Dim counaddright As Integer = 0
                        Dim counaddleft As Integer = 0
                        ' A "*" met on the way starts the same bracket-aware backward walk as
                        ' above. The result is returned as soon as that walk ends.
                        For j As Integer = i To str.Length
                            curstr = str.Substring(str.Length - j, 1)
                            resut = curstr & resut
                            If curstr = "）" Then '右括号 添加
                                counaddright = counaddright + 1
                                Continue For
                            End If

                            If curstr = ")" Then '右括号英文 添加
                                counaddleft = counaddleft + 1
                                Continue For
                            End If

                            If curstr = "（" Then '左括号
                                If counaddright = 0 Then
                                    '不添加
                                    resut = resut.Substring(1, resut.Length - 1)
                                    Return resut
                                Else
                                    counaddright = counaddright - 1
                                    Continue For
                                End If
                            End If

                            If curstr = "(" Then '左括号英文
                                If counaddleft = 0 Then
                                    '不添加
                                    resut = resut.Substring(1, resut.Length - 1)
                                    Return resut
                                Else
                                    counaddleft = counaddleft - 1
                                    Continue For
                                End If
                            End If

                            If curstr = "+" Or curstr = "-" Then
                                If counaddright = 0 AndAlso counaddleft = 0 Then
                                    Return resut
                                End If
                            End If
                        Next
                    Else
                        resut = curstr & resut
                    End If

                Next
            End If
        End If
        Return resut
    End Function
    ''' <summary>
    ''' 获得+号后面的一串不是数字的文字
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks>输入内容str结果就是resut</remarks>
    Private Function GetHZsubStr(ByVal str As String) As String
        ' str starts at the "+" found by ClearJss. The result lists the characters after it that
        ' the caller should skip.
        Dim resut As String = ""
        If str = "" Or str.Length = 1 Then Return resut
        Dim firisplusorneg As String = str.Substring(1, 1)
        If firisplusorneg = "+" Or firisplusorneg = "-" Then
            Return resut
        Else
            ' Only a "*" or "/" right after the "+" starts a run. For example, "+*3+4" gives "*3":
            ' collecting stops at the next top-level "+" and leaves that sign out.
            If firisplusorneg = "*" Or firisplusorneg = "/" Then
                resut = resut & firisplusorneg
                Dim curstr As String = ""
                Dim counaddright As Integer = 0
                Dim counaddleft As Integer = 0
                For i As Integer = 2 To str.Length - 1
                    curstr = str.Substring(i, 1)
                    resut = resut & curstr
                    If curstr = "（" Then '左括号 添加
                        counaddleft = counaddleft + 1
                        Continue For
                    End If

                    If curstr = "(" Then '左括号英文 添加
                        counaddright = counaddright + 1
                        Continue For
                    End If

                    ' A closer with no matching opener of the same width ends the run and is not
                    ' included.
                    If curstr = "）" Then  '右括号
                        If counaddleft = 0 Then
                            '不添加
                            resut = resut.Substring(0, resut.Length - 1)
                            '退出循环
                            Exit For
                        Else
                            counaddleft = counaddleft - 1
                            Continue For
                        End If
                    End If

                    If curstr = ")" Then  '右括号英文
                        If counaddright = 0 Then
                            '不添加
                            resut = resut.Substring(0, resut.Length - 1)
                            '退出循环
                            Exit For
                        Else
                            counaddright = counaddright - 1
                            Continue For
                        End If
                    End If

                    If curstr = "+" Or curstr = "-" Then
                        If counaddleft = 0 AndAlso counaddright = 0 Then
                            '不添加
                            resut = resut.Substring(0, resut.Length - 1)
                            '退出循环
                            Exit For
                        End If
                    End If


                Next
            Else
                ' Any other character after the "+" gives "", so the caller skips nothing.
                Return resut
            End If
            Return resut
        End If

    End Function
    ''' <summary>
    ''' The opening curly quote becomes "(" and the closing one ")", and the change reaches the caller through ByRef. Returns
    ''' True only when at least one quote was found.
    ''' </summary>
    Private Function IshaveKH(ByRef restr As String) As Boolean
        If String.IsNullOrEmpty(restr) Then
            Return False
        End If
        '判断是否有引号

        Dim index1 As Integer = restr.IndexOf(ChrW(&H201C))
        Dim index2 As Integer = restr.IndexOf(ChrW(&H201D))

        ' Either mark on its own is enough to return True and have it replaced.
        If index1 = -1 AndAlso index2 = -1 Then
            Return False
        End If

        restr = restr.Replace(ChrW(&H201C), "(")
        restr = restr.Replace(ChrW(&H201D), ")")
        Return True
    End Function

End Class
