' Evaluates a formula string to a number and keeps the value with its remark, identifiers and
' check-content lists. Calc works on a copy of formula. It cuts 【…】 spans, drops one leading
' minus, maps full-width and alternative operator symbols to ASCII, deletes [..] groups and
' lowercases the text, then hands it to FormalCount.CountStr and stores the value in result. The
' isCalc flag makes later Calc calls return at once, and Copy carries that flag over. The private
' helpers rewrite formula text by scanning characters: they turn brackets into parentheses, cut
' out multiplications between non-numeric terms, unwrap parenthesised numbers and tidy minus
' signs.
Imports Func
Imports System.Text.RegularExpressions
Namespace Global.CptLib

Public Class CalcResult
    Public formula As String
    Public result As Double
    Public remark As String
    Public TQD As String
    Public pfid As Integer
    Public characteristic As String
    Public checkHost As Object
    Public col3DCheckDedContent As List(Of CheckContent)
    Public col3DCheckAddContent As List(Of CheckContent)

    Private Shared clc As New RaldaZa.NetExtension.FormalCount
    ''' <summary>
    ''' Set once Calc reaches evaluation; while it is True, Calc returns True without touching
    ''' result again.
    ''' </summary>
    Private isCalc As Boolean = False
    ''' <summary>
    ''' Starts the text fields as empty strings so Calc can call string members on formula; pfid and
    ''' characteristic keep their defaults.
    ''' </summary>
    Sub New()
        formula = ""
        remark = ""
        TQD = ""
        result = 0
    End Sub

    ''' <summary>
    ''' Returns True when the cleaned formula evaluates and writes the value to result; returns
    ''' False when FormalCount.CountStr rejects it, leaving result unchanged. Only the first call
    ''' evaluates.
    ''' </summary>
    Public Function Calc() As Boolean
        If isCalc Then Return True
        ' Strings are immutable, so rewriting tmpstr below never changes formula itself.
        Dim tmpstr As String = formula.Clone
        ' CutStr takes tmpstr by reference, so its removal of 【…】 spans lands in tmpstr, e.g.
        ' "2*3【note】" becomes "2*3".
        CutStr(tmpstr)
        ClearZero(tmpstr)
        ClearJJH(tmpstr)
        ClearDoubleKH(tmpstr)
        If tmpstr.Length > 0 Then
            ' Only one leading minus is removed, so "-3*2" is evaluated as "3*2".
            If tmpstr.Substring(0, 1) = "-" Then tmpstr = tmpstr.Substring(1, tmpstr.Length - 1)
        End If
        tmpstr = tmpstr.Replace("-(", "")

        ' Full-width and typographic symbols are mapped to ASCII operators, e.g. "（2＋3）×4" becomes
        ' "(2+3)*4".
        tmpstr = tmpstr.Replace("÷", "/")
        tmpstr = tmpstr.Replace("＼", "\")
        tmpstr = tmpstr.Replace(".", ".")
        tmpstr = tmpstr.Replace("（", "(")
        tmpstr = tmpstr.Replace("）", ")")

        tmpstr = tmpstr.Replace("×", "*")
        ' Plain letters x and X also count as multiplication, so "2x3" becomes "2*3", and an x
        ' inside a word becomes "*" too.
        tmpstr = tmpstr.Replace("x", "*")
        tmpstr = tmpstr.Replace("X", "*")
        tmpstr = tmpstr.Replace("－", "-")
        tmpstr = tmpstr.Replace("—", "-")
        tmpstr = tmpstr.Replace("＋", "+")
        tmpstr = tmpstr.Replace("﹢", "+")

        ' Deletes bracketed groups such as "[len]", so "2*[len]3" becomes "2*3"; a group needs at
        ' least one character between the brackets, so "[]" stays.
        tmpstr = Regex.Replace(tmpstr, "(\[.[^\[\]]*?])", "", RegexOptions.IgnoreCase)
        ' Lowercasing comes after the x/X replacement, so a capital X never survives as a letter.
        tmpstr = tmpstr.ToLower
        Dim checkValue As String = ""
        Dim fc As New RaldaZa.NetExtension.FormalCount
        Dim rvalue As Double
        ' The flag is raised before evaluation, so later calls return True whether or not this
        ' evaluation succeeded.
        isCalc = True
        ' result is assigned only when CountStr returns True.
        If fc.CountStr(tmpstr, rvalue, checkValue) Then
            result = rvalue
            Return True
        Else
            Return False
        End If

    End Function



    ''' <summary>
    ''' Removes parenthesis pairs by index and returns the rewritten text, or str unchanged when
    ''' nothing is marked. Each matched pair is recorded in arr2 as its opening and closing
    ''' positions, in the order the pairs close. A pair is marked when its closing position is
    ''' directly before the closing position of the next recorded pair and that pair opens one place
    ''' after it.
    ''' </summary>
    Private Function ClearDoubleKH(ByVal str As String) As String
        Dim arr1 As New Collection '正括号
        Dim arr2 As New Collection '对应结果所在数组
        Dim zf1 As String
        Dim skip As Boolean = False '是否跳过
        ' Full-width parentheses count as ASCII ones. Each ")" needs an earlier unmatched "(",
        ' because a close pops the last open index from arr1.
        For I = 0 To str.Length - 1
            zf1 = str.Substring(I, 1)
            If skip = True Then
                Continue For
            End If

            If zf1 = "(" OrElse zf1 = "（" Then
                zf1 = zf1.Replace(zf1, "(")
            ElseIf zf1 = ")" OrElse zf1 = "）" Then
                zf1 = zf1.Replace(zf1, ")")
            End If
            If zf1 = "(" Then
                arr1.Add(I)
            ElseIf zf1 = ")" Then

                ' Collection is 1-based, so arr1(arr1.Count) is the most recent "(", which makes
                ' this a stack pop.
                Dim index As Integer = arr1(arr1.Count)
                arr1.Remove(arr1.Count)
                arr2.Add(index)
                arr2.Add(I)
            ElseIf zf1 = "【" Then
                skip = True
            ElseIf zf1 = "】" Then
                skip = False
            End If
        Next
        If arr2.Count = 0 Then Return str
        If arr2.Count Mod 2 <> 0 Then Return str
        Dim r As New Collection '要除外的集合
        ' arr2 holds open, close, open, close…; at step i, arr2(i)/arr2(i+1) is one pair and
        ' arr2(i+2)/arr2(i+3) is the pair closed next. For "((a))" the inner pair closes first,
        ' giving 1,3,0,4. Closes 3 and 4 are adjacent, but the opens go 1 then 0, so right-left is
        ' -1 and nothing is marked.
        For i = 1 To arr2.Count - 2 Step 2
            Dim index As Integer = arr2(i + 1)
            Dim index1 As Integer = arr2(i + 3)
            If index1 - index = 1 Then
                Dim left As Integer = arr2(i)
                Dim right As Integer = arr2(i + 2)
                If right - left = 1 Then
                    ' r is keyed by character position, so Contains below tests an index;
                    ' Collection rejects a duplicate key by throwing.
                    r.Add(left, left)
                    r.Add(index, index)
                Else
                    Continue For
                End If
            Else
                Continue For
            End If
        Next
        If r.Count > 0 Then
            Dim result As String = ""
            For i = 0 To str.Length - 1
                If r.Contains(i) Then Continue For
                result += str.Substring(i, 1)
            Next
            Return result
        Else
            Return str
        End If
    End Function
    ''' <summary>
    ''' Works on its own copy of str and returns the cleaned text. It turns square brackets into
    ''' parentheses, cuts out multiplications between non-numeric terms and unwraps parentheses
    ''' around plain numbers. It then drops one leading minus when more than one character remains.
    ''' </summary>
    Public Function ClearZero(ByVal str As String) As String
        ClearKZH(str)
        ClearL(str)
        ' ClearJss acts only on "*", so ClearL runs again after IshaveKH turns "×" or "x" into
        ' "*". The next check finds neither, so this loop runs at most one extra pass.
        While IshaveKH(str)
            ClearL(str)
        End While
        ClearKH(str)
        ' A lone "-" is returned as it is, while "-5" becomes "5".
        If str.Length > 1 Then
            If str.Substring(0, 1) = "-" Then
                Return str.Substring(1, str.Length - 1)
            End If
        End If
        Return str
    End Function

    ''' <summary>
    ''' Returns a copy of str with one trailing minus removed and each "-" dropped that is followed
    ''' by "+" or preceded by "(", e.g. "(-3)-+2-" becomes "(3)+2".
    ''' </summary>
    Private Function ClearJJH(ByVal str As String) As String
        Dim RetStr As String = ""
        If str.Length > 0 Then
            If str.Substring(str.Length - 1, 1) = "-" Then
                str = str.Substring(0, str.Length - 1)
            End If
        End If

        Dim zf As String = ""
        Dim hzfx As String = ""
        For j As Integer = 0 To str.Length - 1
            zf = str.Substring(j, 1)
            If zf = "-" Then
                hzfx = str.Substring(j + 1, 1)
                If hzfx = "+" Then Continue For
                If j > 0 Then
                    Dim pzf As String = str.Substring(j - 1, 1)
                    If pzf = "(" Then Continue For
                    RetStr &= zf
                Else
                    RetStr &= zf
                End If
            Else
                RetStr &= zf
            End If
        Next
        Return RetStr
    End Function

    ''' <summary>
    ''' Reports whether restr holds "×" or a lowercase "x" and, if so, replaces both with "*" in the
    ''' caller's variable; an uppercase "X" is not detected.
    ''' </summary>
    Private Function IshaveKH(ByRef restr As String) As Boolean
        Dim c1 As Integer = restr.IndexOf("×")
        Dim c2 As Integer = restr.IndexOf("x")
        If c1 = -1 AndAlso c2 = -1 Then
            Return False
        Else
            restr = restr.Replace("×", "*")
            restr = restr.Replace("x", "*")
            Return True
        End If
    End Function

    ''' <summary>
    ''' Unwraps parentheses or square brackets whose content is only digits and dots, e.g.
    ''' "(2.5)*[3]" becomes "2.5*3". A bracket followed by any other character is copied as is, and
    ''' scanning resumes just after it. Once "【" is seen, the rest of the string is copied
    ''' unchanged.
    ''' </summary>
    Private Sub ClearKH(ByRef str As String)
        Dim strout As String = ""
        Dim bc As Boolean = False
        Dim strtemp As String = "" '临时存值
        '成对括号存在的，全部扣除
        For j As Integer = 0 To str.Length - 1
            strtemp = str.Substring(j, 1)
            If bc Then '如果已经启动
                strout &= strtemp
                Continue For
            End If
            '判断启动
            If strtemp = "(" Then
                Dim minstr As String = "("
                For k As Integer = j + 1 To str.Length - 1
                    If str.Substring(k, 1) = "." Then
                        minstr &= str.Substring(k, 1)
                    ElseIf IsNumeric(str.Substring(k, 1)) Then
                        minstr &= str.Substring(k, 1)
                    ElseIf str.Substring(k, 1) = ")" Then
                        ' Dropping the first character of minstr removes the bracket it was seeded
                        ' with. Moving j to k makes the outer loop carry on after the closing
                        ' bracket.
                        minstr = minstr.Substring(1, minstr.Length - 1)
                        j = k
                        strout &= minstr
                        Exit For
                    Else
                        strout &= strtemp
                        Exit For
                    End If
                Next
            ElseIf strtemp = "[" Then
                Dim minstr As String = "["
                For k As Integer = j + 1 To str.Length - 1
                    If str.Substring(k, 1) = "." Then
                        minstr &= str.Substring(k, 1)
                    ElseIf IsNumeric(str.Substring(k, 1)) Then
                        minstr &= str.Substring(k, 1)
                    ElseIf str.Substring(k, 1) = "]" Then
                        minstr = minstr.Substring(1, minstr.Length - 1)
                        j = k
                        strout &= minstr
                        Exit For
                    Else
                        strout &= strtemp
                        Exit For
                    End If
                Next
            ElseIf strtemp = "【" Then
                bc = True
                strout &= strtemp
            ElseIf strtemp = "】" Then
                bc = False
                strout &= strtemp
            Else
                strout &= strtemp
            End If
        Next
        str = strout
    End Sub
    ''' <summary>
    ''' Replaces every "[" with "(" and every "]" with ")" in the caller's variable, so later steps
    ''' see only round brackets.
    ''' </summary>
    Private Sub ClearKZH(ByRef str As String)
        If str = "" Then Exit Sub
        Dim strout As String = "" '输出result
        Dim strtemp As String = "" '临时存值
        For i = 0 To str.Length - 1
            strtemp = str.Substring(i, 1)
            If strtemp = "[" Then
                strtemp = "("
            ElseIf strtemp = "]" Then
                strtemp = ")"
            End If
            strout &= strtemp
        Next
        str = strout

    End Sub

    ''' <summary>
    ''' Hands the same by-reference string to ClearJss.
    ''' </summary>
    Private Sub ClearL(ByRef str As String)
        ClearJss(str)
        Exit Sub
    End Sub

    '开头第一个汉字0
    Private Function GetHZsubStr(ByVal str As String) As String
        ' Given text that starts with "*", returns the division chain right after it. The chain
        ' starts with the "÷" or "\" that follows the "*" and ends before the first top-level "+"
        ' or "-" or an unmatched closing bracket. For example, "*÷2+3" gives "÷2". Any other
        ' character after "*" gives "", so ClearJss skips nothing.
        Dim retstr As String = "" '输出值
        If str = "" Or str.Length = 1 Then
            Return retstr
        End If
        ' Index 1 is the character after the leading "*".
        Dim c As String = str.Substring(1, 1) '第一个
        If c = "-" Or c = "+" Then
            Return retstr
        Else
            If c = "÷" Or c = "\" Then
                retstr &= c
                Dim temp As String = ""
                Dim comtl As Integer = 0
                Dim comtr As Integer = 0
                For i As Integer = 2 To str.Length - 1
                    temp = str.Substring(i, 1)
                    retstr &= temp
                    If temp = "[" Then
                        comtl += 1
                    ElseIf temp = "(" Then
                        comtr += 1
                    ElseIf temp = "]" Then
                        ' The counters track brackets opened inside the chain. A closing bracket
                        ' met at count zero belongs to outer text, so it ends the chain, and the
                        ' character just appended is cut off again.
                        If comtl = 0 Then
                            retstr = retstr.Substring(0, retstr.Length - 1)
                            Return retstr
                        Else
                            comtl -= 1
                        End If
                    ElseIf temp = ")" Then
                        If comtr = 0 Then
                            retstr = retstr.Substring(0, retstr.Length - 1)
                            Return retstr
                        Else
                            comtr -= 1
                        End If
                    ElseIf temp = "-" Or temp = "+" Then
                        If comtl = 0 AndAlso comtr = 0 Then
                            retstr = retstr.Substring(0, retstr.Length - 1)
                            Return retstr
                        End If
                    End If
                Next
            Else
                Return ""
            End If
            Return retstr
        End If

    End Function

    '求结尾第一个汉字
    Private Function GetPresubStr(ByVal str As String) As String
        ' Given text that ends with "*", returns the term in front of it, which ClearJss trims
        ' from its output. A sign directly before "*" is returned alone. Otherwise characters are
        ' gathered backwards until a bracket, which is left out, or a "+" or "-", which is kept as
        ' the term's sign. Meeting "÷" switches to a bracket-aware scan that takes the whole
        ' division chain. Example: "1+ab*" gives "+ab", so "1+ab" is cut back to "1".
        Dim retstr As String = ""
        If str = "" OrElse str.Length = 1 Then
            Return retstr
        End If
        Dim c As String = str.Substring(str.Length - 2, 1)
        If c = "-" Or c = "+" Then
            retstr = c
            Return retstr
        Else
            If c = "÷" Then
                retstr &= c
                Dim temp As String = ""
                Dim comtl As Integer = 0
                Dim comtr As Integer = 0
                ' Starting at 3 reads two places before the "*", the character in front of the
                ' "÷".
                For i As Integer = 3 To str.Length
                    temp = str.Substring(str.Length - i, 1)
                    retstr = temp & retstr
                    If temp = "]" Then
                        comtl += 1
                    ElseIf temp = ")" Then
                        comtr += 1
                    ElseIf temp = "[" Then
                        If comtl = 0 Then
                            retstr = retstr.Substring(1, retstr.Length - 1)
                            Return retstr
                        Else
                            comtl -= 1
                        End If
                    ElseIf temp = "(" Then
                        If comtr = 0 Then
                            retstr = retstr.Substring(1, retstr.Length - 1)
                            Return retstr
                        Else
                            comtr -= 1
                        End If
                    ElseIf temp = "-" Or temp = "+" Then
                        If comtl = 0 AndAlso comtr = 0 Then
                            Return retstr
                        End If
                    End If
                Next
            ElseIf c = "(" Or c = ")" Or c = "[" Or c = "]" Then
                ' A bracket directly before "*" yields "", so nothing is trimmed.
                Return ""
            Else
                Dim temp As String = ""
                For j As Integer = 2 To str.Length
                    temp = str.Substring(str.Length - j, 1)
                    If temp = "(" Or temp = ")" Or temp = "[" Or temp = "]" Then
                        Return retstr
                    ElseIf temp = "-" Or temp = "+" Then
                        retstr = temp & retstr
                        Return retstr
                    ElseIf temp = "÷" Then
                        Dim comtl As Integer = 0
                        Dim comtr As Integer = 0
                        For i As Integer = j To str.Length
                            temp = str.Substring(str.Length - i, 1)
                            retstr = temp & retstr
                            If temp = "]" Then
                                comtl += 1
                            ElseIf temp = ")" Then
                                comtr += 1
                            ElseIf temp = "[" Then
                                If comtl = 0 Then
                                    retstr = retstr.Substring(1, retstr.Length - 1)
                                    Return retstr
                                Else
                                    comtl -= 1
                                End If
                            ElseIf temp = "(" Then
                                If comtr = 0 Then
                                    retstr = retstr.Substring(1, retstr.Length - 1)
                                    Return retstr
                                Else
                                    comtr -= 1
                                End If
                            ElseIf temp = "-" Or temp = "+" Then
                                If comtl = 0 AndAlso comtr = 0 Then
                                    Return retstr
                                End If
                            End If

                        Next
                        Return retstr
                    Else
                        retstr = temp & retstr
                    End If
                Next
            End If
            Return retstr
        End If

    End Function


    ''' <summary>
    ''' Rewrites restr in place, removing each "*" whose neighbours are both non-numeric (neither a
    ''' digit nor "."). The term before it goes too, via GetPresubStr on the output so far, along
    ''' with any division chain after it, via GetHZsubStr. A "*" next to a digit or "." is kept.
    ''' Trace: "2+ab*cd" becomes "2cd".
    ''' </summary>
    Private Sub ClearJss(ByRef restr As String)
        Dim tmpstr As String = restr
        restr = ""
        Dim we As String = "" '第二个汉字段
        Dim check As String = "" '检查第一个字符
        Dim str1 As String = ""
        Dim cpstr As String = ""
        For i As Integer = 0 To tmpstr.Length - 1
            check = tmpstr.Substring(i, 1)
            ' A "*" at the start only looks ahead; a lone "*" as the whole string ends the scan
            ' with empty output.
            If check = "*" Then
                If i = 0 Then
                    If i < tmpstr.Length - 1 Then
                        Dim check2 As String = tmpstr.Substring(i + 1, 1)
                        If Not IsNumeric(check2) AndAlso check2 <> "." Then
                            str1 = tmpstr.Substring(i, tmpstr.Length - i)
                            we = GetHZsubStr(str1)
                            ' Adding the chain length to the loop's own step skips the "*" and the
                            ' whole chain, e.g. in "*÷2+3" scanning resumes at "+".
                            i += we.Length
                            Continue For
                        Else
                            restr &= check
                            Continue For
                        End If
                    Else
                        Exit For
                    End If
                Else
                    If i < tmpstr.Length - 1 Then
                        Dim check2 As String = tmpstr.Substring(i + 1, 1)
                        ' The left neighbour is read from the output built so far, so characters
                        ' already trimmed are not considered.
                        Dim checkr As String = restr.Substring(restr.Length - 1, 1)
                        If (Not IsNumeric(checkr)) AndAlso checkr <> "." AndAlso (Not IsNumeric(check2)) AndAlso (check2 <> ".") Then
                            cpstr = restr & "*"
                            checkr = GetPresubStr(cpstr)
                            restr = restr.Substring(0, restr.Length - checkr.Length)
                            str1 = tmpstr.Substring(i, tmpstr.Length - i)
                            we = GetHZsubStr(str1)
                            i += we.Length
                            Continue For
                        Else
                            restr &= check
                            Continue For
                        End If
                    ElseIf i = tmpstr.Length - 1 Then

                        ' A trailing "*" is kept only after a digit or "."; otherwise it is
                        ' dropped together with the term before it.
                        Dim checkr As String = restr.Substring(restr.Length - 1, 1)
                        If (Not IsNumeric(checkr)) AndAlso checkr <> "." Then
                            cpstr = restr & "*"
                            we = GetPresubStr(cpstr)
                            restr = restr.Substring(0, restr.Length - we.Length)
                            Exit For
                        Else
                            restr &= check
                            Exit For
                        End If
                    Else
                        Continue For
                    End If

                End If
            Else
                restr &= check
                Continue For
            End If
        Next

        Exit Sub
    End Sub


    ''' <summary>
    ''' Deletes the span from the first "【" through the first "】", then recurses until no pair is
    ''' left, e.g. "a【x】b【y】" becomes "ab". It stops when the first "】" comes before the first "【".
    ''' </summary>
    Private Sub CutStr(ByRef str As String)
        If str.Contains("【") And str.Contains("】") Then
            If str.IndexOf("【"c) < str.IndexOf("】"c) Then
                str = str.Substring(0, str.IndexOf("【"c)) & str.Substring(str.IndexOf("】"c) + 1)
                CutStr(str)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies field by field. The check-content lists and checkHost are assigned by reference, so
    ''' both objects share them. Copying isCalc means the copy will not evaluate again.
    ''' </summary>
    Public Function Copy() As CalcResult
        Dim r As New CalcResult

        r.formula = Me.formula
        r.result = Me.result
        r.remark = Me.remark
        r.pfid = Me.pfid
        r.TQD = Me.TQD
        r.characteristic = Me.characteristic
        r.checkHost = Me.checkHost
        r.col3DCheckAddContent = Me.col3DCheckAddContent
        r.col3DCheckDedContent = Me.col3DCheckDedContent
        r.isCalc = Me.isCalc

        Return r
    End Function
End Class
End Namespace
