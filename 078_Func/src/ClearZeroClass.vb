''' <summary>
''' Simplifies quantity formulas by removing terms that a lone zero makes zero, then writes the
''' cleaned records to the ins_compute_result table through the shared g_db object. ClearZeroByFloor
''' walks nested collections of CountRecClass records, rewrites each record's formula with
''' ClearZero, and passes a growing list to Save. ClearZero runs several string passes in order.
''' ClearL strips spaces and zero terms, IshaveKH turns emptied brackets into 0 so ClearL can
''' repeat, ClearKH unwraps brackets around plain numbers, and ClearJH merges "+-". Zero-term
''' removal depends on GetPresubStr and GetHZsubStr, which find how far a product around a zero
''' reaches while counting nested (), [] and 【】 brackets.
''' </summary>
Public Class ClearZeroClass
    ''' <summary>
    ''' resultCol is read as three levels: each element is a Collection of Collections whose items
    ''' are CountRecClass records. Each record's formula is overwritten with its cleaned text before
    ''' it is saved.
    ''' </summary>
    Public Sub ClearZeroByFloor(ByVal floorfrom As Integer, ByVal floorto As Integer, ByVal resultCol As Collection)
        ' factlist is shared by all groups and never cleared, so each Save call receives every
        ' record handled so far.
        Dim factlist As New ArrayList

        For Each floorItems As Collection In resultCol
            Dim itm As CountRecClass = Nothing

            Dim str As String = ""
            For Each lst As Collection In floorItems
                For Each itm In lst
                    str = itm.formula
                    str = ClearZero(str)
                    itm.formula = str

                    factlist.Add(itm)

                    ' Save deletes and reinserts every listed record of this item's class. Records
                    ' of that class saved on earlier iterations are therefore written again. For
                    ' example, with two class A records, the second call deletes the first
                    ' record's row and then inserts both rows.
                    Call Save(factlist, floorfrom, floorto, itm.cptclass)
                Next
            Next
        Next
    End Sub


    ''' <summary>
    ''' Each call first deletes the stored rows for this class and floor range, then inserts every
    ''' item in resul of that class, so a rerun replaces earlier results instead of adding to them.
    ''' </summary>
    Private Sub Save(ByVal resul As ArrayList, ByVal floorfrom As Integer, ByVal floorto As Integer, ByVal className As String)
        '添加计算结果集
        If resul Is Nothing Then Exit Sub

        ' The delete matches rows by the floorfrom and floorto arguments, while each inserted row
        ' takes its floors from its own record.
        Dim sql As String = "delete from ins_compute_result where cptclass=? and floorfrom=? and floorto=? "
        ' The shared parameter list is cleared before each statement because the ? placeholders
        ' are bound by position, in the order the parameters are added.
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(className, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(floorfrom, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(floorto, Nothing, Nothing, Nothing)
        ' If the delete fails, nothing is inserted and the old rows remain.
        If Not g_db.ExecSQLPara(sql, True, "", CommandType.Text) Then Exit Sub

        For ii As Integer = 0 To resul.Count - 1
            Dim res As CountRecClass = CType(resul(ii), CountRecClass)
            ' Records of other classes are skipped here. They are written by the Save calls made
            ' for their own class.
            If res.cptclass <> className Then Continue For


            ' A new key is fetched for every row, so there is one lookup per insert.
            Dim tid As Integer = DBOperationClass.GetTableNextID("ins_compute_result")

            ' The insert names no columns, so the parameters below must stay in the table's column
            ' order.
            sql = "insert into ins_compute_result values(?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(tid, Nothing, Nothing, Nothing)                         '主键
            g_db.SqlParameters.Add(res.pid, Nothing, Nothing, Nothing)                     '专业代码
            g_db.SqlParameters.Add(res.floorfrom, Nothing, Nothing, Nothing)               '起始楼层
            g_db.SqlParameters.Add(res.floorto, Nothing, Nothing, Nothing)                 '终止楼层
            g_db.SqlParameters.Add(res.papername, Nothing, Nothing, Nothing)               'papername
            g_db.SqlParameters.Add(res.cptclass, Nothing, Nothing, Nothing)                'cptclass
            g_db.SqlParameters.Add(res.fno, Nothing, Nothing, Nothing)                     '楼层代码
            g_db.SqlParameters.Add(res.fid, Nothing, Nothing, Nothing)                     '楼层ID
            g_db.SqlParameters.Add(res.name, Nothing, Nothing, Nothing)                    '构件代码
            g_db.SqlParameters.Add(res.position, Nothing, Nothing, Nothing)                '构件位置
            g_db.SqlParameters.Add(res.formula, Nothing, Nothing, Nothing)                 '算量公式
            g_db.SqlParameters.Add(res.result, Nothing, Nothing, Nothing)                  '算量结果
            g_db.SqlParameters.Add(res.pfid, Nothing, Nothing, Nothing)                    '家族ID 0-墙上的门窗  其余-墙上的门窗-该墙ID
            g_db.SqlParameters.Add(res.orderid, Nothing, Nothing, Nothing)                 '排序ID
            g_db.ExecSQLPara(sql, True, "", CommandType.Text)
        Next
    End Sub
    ''' <summary>
    ''' Brackets whose contents are all zero terms are left empty, as in 5+(2×0) becoming 5+().
    ''' IshaveKH turns them into 0 and ClearL runs again, so 5+(2×0) ends as 5. Each replacement
    ''' shortens the string by one character, so the loop ends.
    ''' </summary>
    Public Function ClearZero(ByVal str As String) As String
        ClearL(str)
        ' IshaveKH takes str ByRef, so this loop test also rewrites the formula.
        Do While IshaveKH(str)
            ClearL(str)
        Loop

        ' Unwrapping and sign merging run only after no empty brackets are left.
        ClearKH(str)
        ClearJH(str)
        Return str
    End Function
    ''' <summary>
    ''' Only "+-" is merged, for example 3+-2 becomes 3-2. Replace affects every occurrence.
    ''' </summary>
    Private Sub ClearJH(ByRef str As String)
        Dim restr As String = str
        If restr.Contains("+-") Then
            restr = restr.Replace("+-", "-")
        End If
        str = restr
    End Sub
    ''' <summary>
    ''' This unwraps brackets that hold only digits and dots, so 3+(2.5) becomes 3+2.5. Brackets
    ''' holding anything else are copied unchanged.
    ''' </summary>
    Private Sub ClearKH(ByRef str As String)
        ' temstr builds the output, and k can jump forward past a bracketed number.
        Dim temstr As String = ""
        Dim strsub As String = ""
        For k As Integer = 0 To str.Length - 1
            strsub = str.Substring(k, 1)
            If strsub = "(" Then
                Dim strtem As String = "("
                ' The look-ahead only collects into strtem. Nothing reaches temstr until the first
                ' character that is not a digit or dot decides the case.
                For n As Integer = k + 1 To str.Length - 1
                    If str.Substring(n, 1) = "." Then
                        strtem = strtem + str.Substring(n, 1)
                    ElseIf IsNumeric(str.Substring(n, 1)) Then
                        strtem = strtem + str.Substring(n, 1)
                    Else
                        If str.Substring(n, 1) = ")" Then
                            ' For 3+(2.5), strtem holds "(2.5" at the closing bracket, and
                            ' dropping its first character leaves 2.5.
                            strtem = strtem.Substring(1, strtem.Length - 1)
                            ' Moving k onto the closing bracket skips it, so only the number
                            ' inside is kept.
                            k = n
                            temstr = temstr + strtem
                        Else
                            ' Only the opening bracket is copied here. The outer loop goes on from
                            ' the next character, so the contents are handled normally.
                            temstr = temstr + strsub
                        End If
                        Exit For
                    End If
                Next
            ElseIf strsub = "[" Then
                ' Square brackets get the same handling as round ones, while 【 and 】 fall to the
                ' final branch and are copied.
                Dim strtem As String = "["
                For n As Integer = k + 1 To str.Length - 1
                    If str.Substring(n, 1) = "." Then
                        strtem = strtem + str.Substring(n, 1)
                    ElseIf IsNumeric(str.Substring(n, 1)) Then
                        strtem = strtem + str.Substring(n, 1)
                    Else
                        If str.Substring(n, 1) = "]" Then
                            strtem = strtem.Substring(1, strtem.Length - 1)
                            k = n
                            temstr = temstr + strtem
                        Else
                            temstr = temstr + strsub
                        End If
                        Exit For
                    End If
                Next
            Else
                temstr = temstr + strsub
            End If
        Next
        str = temstr
    End Sub

    ''' <summary>
    ''' Spaces are removed first so that ClearJss sees each zero directly beside its operators.
    ''' </summary>
    Private Sub ClearL(ByRef str As String)
        ClearKZH(str)
        ClearJss(str)
    End Sub

    '去除部分空白字符串
    Private Sub ClearKZH(ByRef str As String)
        If str = "" Then Exit Sub
        Dim strtem As String = ""
        Dim strsub As String = ""
        For k As Integer = 0 To str.Length - 1
            strsub = str.Substring(k, 1)
            ' Only the plain space character is dropped. Tabs and other whitespace are kept.
            If strsub = " " Then
                '去除空白字符串
            Else
                strtem = strtem + strsub
            End If
        Next
        str = strtem
    End Sub

    '计算含零表达式并去除含零表达式中的零，传入值为计算式
    Private Sub ClearJss(ByRef restr As String)
        ' restr is rebuilt from the copy in str. Each character is appended, except that a zero
        ' term is skipped forward while text already appended before it is trimmed back.
        Dim str As String = restr
        restr = ""
        Dim restrsub As String = ""
        Dim hzstr As String = ""
        Dim strsub As String = ""
        Dim strrestr As String = ""
        For k As Integer = 0 To str.Length - 1
            strsub = str.Substring(k, 1)
            ' Only a lone 0 is removed. A zero beside a digit or dot, as in 10 or 0.5, is copied.
            If strsub = "0" Then
                '如果是第一个字符为0
                If k = 0 Then
                    '如果是最后一个字符，则直接退出
                    If k >= str.Length - 1 Then
                        ' A formula that is just 0 ends as an empty string, since nothing was
                        ' appended.
                        Exit For
                    End If
                    restrsub = str.Substring(k + 1, 1)
                    '如果下一个也不是数字
                    If Not IsNumeric(restrsub) AndAlso restrsub <> "." Then
                        '需要去除该0
                        hzstr = str.Substring(k, str.Length - k)
                        ' Trace for 0×3+5: GetHZsubStr returns ×3, k moves to 2, the loop resumes
                        ' at +, and the result is +5.
                        restrsub = GetHZsubStr(hzstr)
                        ' The following Next then steps past the zero and its chain, so those
                        ' characters are never copied.
                        k = k + restrsub.Length
                    Else
                        restr = restr + strsub
                    End If
                    '如果不是第一个字符
                ElseIf k < str.Length - 1 Then
                    restrsub = str.Substring(k + 1, 1)
                    ' str1 is the last character kept so far, standing in for the zero's left
                    ' neighbour.
                    Dim str1 As String = restr.Substring(restr.Length - 1, 1)
                    '如果前面和后面都不是数字、点的都要去除
                    If Not IsNumeric(str1) AndAlso str1 <> "." AndAlso Not IsNumeric(restrsub) AndAlso restrsub <> "." Then

                        ' A 0 is appended because GetPresubStr expects the zero as the final
                        ' character. Trace for 5+2×0×3+1: GetPresubStr(5+2×0) returns +2×, and
                        ' restr drops to 5. GetHZsubStr(0×3+1) returns ×3, k skips it, and the
                        ' result is 5+1.
                        strrestr = restr + "0"
                        str1 = Me.GetPresubStr(strrestr)
                        restr = restr.Substring(0, restr.Length - str1.Length)

                        hzstr = str.Substring(k, str.Length - k)
                        restrsub = GetHZsubStr(hzstr)
                        k = k + restrsub.Length
                    Else
                        restr = restr + strsub
                    End If
                    '如果是最后一个字符的0
                ElseIf k = str.Length - 1 Then
                    ' A trailing zero only looks backward because nothing follows it. For 5+0,
                    ' GetPresubStr returns + and restr becomes 5.
                    Dim str1 As String = restr.Substring(restr.Length - 1, 1)
                    If Not IsNumeric(str1) AndAlso str1 <> "." Then
                        '向前查找运算式，全部去除

                        strrestr = restr + "0"
                        restrsub = GetPresubStr(strrestr)
                        restr = restr.Substring(0, restr.Length - restrsub.Length)
                    Else
                        restr = restr + strsub
                    End If
                End If
            Else
                restr = restr + strsub
            End If

        Next

    End Sub

    '获取前子字符串带0
    Private Function GetPresubStr(ByVal str As String) As String
        Dim strx As String = ""
        If str = "" OrElse str.Length = 1 Then Return strx
        Dim strsub As String
        ' The character before the final zero decides the result. A + or - is returned alone. A ×
        ' pulls in the factors before it, back to a top-level + or - (included) or to the start of
        ' the string. Any other character, such as / or an opening bracket, gives an empty string,
        ' so the caller trims nothing.
        strsub = str.Substring(str.Length - 2, 1)
        If strsub = "+" Or strsub = "-" Then
            strx = strsub
            Return strx
        ElseIf strsub = "×" Then
            strx = strx + strsub
            Dim strtem As String = ""
            '左中括号数量
            Dim jnum As Integer = 0
            '左小括号数量
            Dim xnum As Integer = 0
            '左中括号数量
            Dim znum As Integer = 0
            ' Closing brackets are counted so that bracketed factors such as "(a+b)×" are taken
            ' whole. An unmatched opening bracket ends the scan and is left out, so the enclosing
            ' bracket stays in the formula.
            For k As Integer = 3 To str.Length
                ' k starts at 3 because the last two characters are the zero and the operator, and
                ' strx already holds the operator. For 3×0 the loop adds 3 and returns 3×, which
                ' empties restr.
                strtem = str.Substring(str.Length - k, 1)
                strx = strtem + strx
                If strtem = "]" Then
                    jnum = jnum + 1
                ElseIf strtem = ")" Then
                    xnum = xnum + 1
                ElseIf strtem = "】" Then
                    znum = znum + 1
                ElseIf strtem = "[" Then
                    If jnum = 0 Then
                        strx = strx.Substring(1, strx.Length - 1)
                        Return strx
                    Else
                        jnum = jnum - 1
                    End If
                ElseIf strtem = "(" Then
                    If xnum = 0 Then
                        strx = strx.Substring(1, strx.Length - 1)
                        Return strx
                    Else
                        xnum = xnum - 1
                    End If
                ElseIf strtem = "【" Then
                    If znum = 0 Then
                        strx = strx.Substring(1, strx.Length - 1)
                        Return strx
                    Else
                        znum = znum - 1
                    End If
                ElseIf (strtem = "+" Or strtem = "-") AndAlso jnum = 0 AndAlso xnum = 0 AndAlso znum = 0 Then
                    ' Unlike an unmatched bracket, the top-level sign is kept in strx, so the
                    ' caller trims it together with the product.
                    Return strx
                End If

            Next
        End If
        Return strx
    End Function

    '获取后子字符串带0
    Private Function GetHZsubStr(ByVal str As String) As String
        Dim strx As String = ""
        If str = "" Or str.Length = 1 Then Return strx
        Dim strsub As String
        ' str starts with the zero, and the result is the × or / chain after it, up to but not
        ' including the next top-level + or - or an unmatched closing bracket. A zero followed by
        ' + or -, or by anything else, gives an empty string, so the caller skips only the zero
        ' itself.
        strsub = str.Substring(1, 1)
        If strsub = "+" Or strsub = "-" Then
            Return strx
        ElseIf strsub = "×" Or strsub = "/" Then
            strx = strx + strsub
            Dim strtem As String = ""
            '左中括号数量
            Dim jnum As Integer = 0
            '左小括号数量
            Dim xnum As Integer = 0
            '左中括号数量
            Dim znum As Integer = 0
            For k As Integer = 2 To str.Length - 1
                strtem = str.Substring(k, 1)
                strx = strx + strtem
                If strtem = "[" Then
                    jnum = jnum + 1
                ElseIf strtem = "(" Then
                    xnum = xnum + 1
                ElseIf strtem = "【" Then
                    znum = znum + 1
                ElseIf strtem = "]" Then
                    If jnum = 0 Then
                        ' An unmatched closing bracket belongs to an enclosing group, so it is
                        ' left out of strx and stays in the formula.
                        strx = strx.Substring(0, strx.Length - 1)
                        Return strx
                    Else
                        jnum = jnum - 1
                    End If
                ElseIf strtem = ")" Then
                    If xnum = 0 Then
                        strx = strx.Substring(0, strx.Length - 1)
                        Return strx
                    Else
                        xnum = xnum - 1
                    End If
                ElseIf strtem = "】" Then
                    If znum = 0 Then
                        strx = strx.Substring(0, strx.Length - 1)
                        Return strx
                    Else
                        znum = znum - 1
                    End If
                ElseIf (strtem = "+" Or strtem = "-") AndAlso jnum = 0 AndAlso xnum = 0 AndAlso znum = 0 Then
                    ' The sign is dropped from strx so the caller resumes at it and keeps the term
                    ' that follows.
                    strx = strx.Substring(0, strx.Length - 1)
                    Return strx
                End If
            Next

        Else
            Return ""

        End If
        Return strx
    End Function
    '判断是否有空括号
    Private Function IshaveKH(ByRef restr As String) As Boolean
        ' Only [] and () are detected. An empty 【】 is neither found nor replaced.
        Dim dstr As Integer = restr.IndexOf("[]")
        Dim xstr As Integer = restr.IndexOf("()")
        If dstr = -1 AndAlso xstr = -1 Then Return False
        ' Replace rewrites every occurrence at once. The result goes back through the ByRef
        ' argument, so a single call can clear several empty brackets.
        restr = restr.Replace("[]", "0")
        restr = restr.Replace("()", "0")
        Return True
    End Function
End Class
