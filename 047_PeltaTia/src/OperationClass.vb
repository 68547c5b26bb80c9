' Tests an element against a text filter such as "Width>=200;Height<3000". IsCondition splits the
' filter at ";" into conditions, and ConditionSplit separates each one into a parameter name, an
' operator symbol and a value. The caller's delegate reads that parameter from the element, and
' IsMatchingResults compares the two values. It compares numbers when the condition value is
' numeric, and otherwise uses ExistKeyStr for text matching with comma-separated alternatives and
' "*" wildcards found by IsLike. The operator passes between these methods as one symbol (=, ≠, <,
' >, ≤, ≥), which is why ConditionSplit rewrites the two-character forms.
Imports System
Imports System.Linq
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB

Public Class OperationClass
    ''' <summary>
    ''' 过滤条件判断,支持多条件筛选;
    ''' 分号隔开，等于;大于;小于;大于等于;小于等于
    ''' </summary>
    ''' <param name="condValue">条件值</param>
    ''' <param name="fun">获取构件属性值的func委托</param>
    ''' <param name="elem"></param>
    ''' <param name="doc">文档</param>
    ''' <param name="app">接口</param>
    ''' <returns>匹配结果</returns>
    Public Shared Function IsCondition(condValue As String, fun As Func(Of Element, Document, String, String), elem As Element, doc As Document, app As Application) As Boolean
        ' With several conditions, all must hold: the loop stops at the first False, so the result
        ' is True only if every non-empty condition matched. Example: "Width>=200;Height<3000"
        ' with Width 250 and Height 2800 gives True, while Width 150 stops at the first condition
        ' with False.
        Dim result As Boolean = False
        If String.IsNullOrEmpty(condValue) Then Return result '如果条件值为空,则筛选结果为false
        If condValue.Contains(";") Then
            Dim condsStr As String() = condValue.Split(";"c)
            For Each [cStr] As String In condsStr
                ' Empty pieces, as from a trailing ";", are skipped; if every piece is empty,
                ' result stays False.
                If String.IsNullOrEmpty([cStr]) Then Continue For
                Dim fh As String = ""
                Dim conds As String() = ConditionSplit([cStr], fh)
                Dim fi As String = fh
                ' conds(0) is the parameter name handed to the delegate, which returns that
                ' parameter's value on elem as text; conds(1) is the condition value.
                Dim nValu As String = fun.Invoke(elem, doc, conds(0))
                result = IsMatchingResults(fh, conds(1), nValu)
                If Not result Then
                    Exit For
                End If
            Next
        Else
            Dim fh As String = ""
            Dim conds As String() = ConditionSplit(condValue, fh)
            Dim fi As String = fh
            ' A single condition with no recognized operator gets Nothing from ConditionSplit and
            ' leaves result False.
            If conds IsNot Nothing Then
                If Not String.IsNullOrEmpty(fh) Then
                    Dim nValu As String = fun.Invoke(elem, doc, conds(0))
                    result = IsMatchingResults(fh, conds(1), nValu)
                End If
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' 分隔提取匹配值; =,等于; >,大于; <,小于; >=,大于等于; <=, 小于等于
    ''' </summary>
    ''' <param name="condStr">条件字符串</param>
    ''' <param name="fh">符号方向</param>
    ''' <returns>返回匹配数组</returns>
    Public Shared Function ConditionSplit(condStr As String, ByRef fh As String) As String()
        ' The branch order matters: two-character operators and ≠ are tested before "=", ">" and
        ' "<"; otherwise "Width>=200" would be split at "=" into "Width>" and "200". The text is
        ' cut by replacing the operator with "|" and splitting there, so "Width>=200" gives fh "≥"
        ' and {"Width", "200"}. The parts are not trimmed.
        Dim result As String() = Nothing
        If condStr.Contains("<=") OrElse condStr.Contains("≤") Then
            fh = "≤"
            If condStr.Contains("≤") Then
                Dim newCondStr As String = condStr.Replace("≤", "|")
                result = newCondStr.Split("|"c)
            Else
                Dim newCondStr As String = condStr.Replace("<=", "|")
                result = newCondStr.Split("|"c)
            End If
        ElseIf condStr.Contains(">=") OrElse condStr.Contains("≥") Then
            fh = "≥"
            If condStr.Contains("≥") Then
                Dim newCondStr As String = condStr.Replace("≥", "|")
                result = newCondStr.Split("|"c)
            Else
                Dim newCondStr As String = condStr.Replace(">=", "|")
                result = newCondStr.Split("|"c)
            End If
        ElseIf condStr.Contains("<>") OrElse condStr.Contains("≠") Then
            fh = "≠"
            If condStr.Contains("≠") Then
                Dim newCondStr As String = condStr.Replace("≠", "|")
                result = newCondStr.Split("|"c)
            Else
                Dim newCondStr As String = condStr.Replace("<>", "|")
                result = newCondStr.Split("|"c)
            End If
        ElseIf condStr.Contains("=") Then
            fh = "="
            result = condStr.Split("="c)
        ElseIf condStr.Contains(">") OrElse condStr.Contains(">") Then
            fh = ">"
            If condStr.Contains(">") Then
                Dim newCondStr As String = condStr.Replace(">", "|")
                result = newCondStr.Split("|"c)
            Else
                Dim newCondStr As String = condStr.Replace(">", "|")
                result = newCondStr.Split("|"c)
            End If
        ElseIf condStr.Contains("<") OrElse condStr.Contains("<") Then
            fh = "<"
            If condStr.Contains("<") Then
                Dim newCondStr As String = condStr.Replace("<", "|")
                result = newCondStr.Split("|"c)
            Else
                Dim newCondStr As String = condStr.Replace("<", "|")
                result = newCondStr.Split("|"c)
            End If
        End If

        ' When no operator is found, Nothing is returned and fh keeps whatever value the caller
        ' passed in.
        Return result
    End Function

    ''' <summary>
    ''' 是否要模糊匹配
    ''' </summary>
    ''' <param name="likeStr">需要判断的字符串</param>
    ''' <returns></returns>
    Public Shared Function IsLike(likeStr As String) As Boolean
        Dim result As Boolean = False
        ' True when the trimmed text starts or ends with "*". An empty or all-space string also
        ' gives True, because LastIndexOf and Length - 1 are then both -1.
        If (likeStr.Trim().IndexOf("*") = 0) Or (likeStr.Trim().LastIndexOf("*") = (likeStr.Trim().Length - 1)) Then result = True
        Return result
    End Function

    ''' <summary>
    ''' 包括关键字
    ''' </summary>
    ''' <param name="comCont">比较的内容</param>
    ''' <param name="comStr">被比较的条件字符串</param>
    ''' <returns></returns>
    Public Shared Function ExistKeyStr(comCont As String, comStr As String) As Boolean
        ' comStr may list alternatives separated by ","; the first one that matches makes the
        ' result True. A wildcard alternative has every "*" removed and is then looked for
        ' anywhere in comCont, so "*Wall" also matches "WallA". Other alternatives must equal
        ' comCont exactly. Example: "*Wall,Slab" against "ExtWall-01" gives True through the first
        ' alternative.
        Dim result As Boolean = False
        If comStr.Contains(",") Then
            Dim conds As String() = comStr.Split(","c)
            For Each condStr As String In conds
                If IsLike(condStr) Then
                    Dim newCond As String = condStr.Replace("*", "")
                    If comCont.Contains(newCond) Then
                        result = True
                        Exit For
                    End If
                Else
                    If String.Equals(comCont, condStr) Then
                        result = True
                        Exit For
                    End If
                End If
            Next
        Else
            If IsLike(comStr) Then
                Dim newCond As String = comStr.Replace("*", "")
                If comCont.Contains(newCond) Then
                    result = True
                End If
                ' A comCont equal to the raw pattern, "*" included, also counts as a match.
                If String.Equals(comCont, comStr) Then
                    result = True
                End If
            Else
                If String.Equals(comCont, comStr) Then
                    result = True
                End If
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' 两个值是否满足筛选要求
    ''' </summary>
    ''' <param name="fh">符号</param>
    ''' <param name="oValu">原始值</param>
    ''' <param name="nValu">判断的值</param>
    ''' <returns>结果</returns>
    Public Shared Function IsMatchingResults(fh As String, oValu As String, nValu As String) As Boolean
        ' oValu is the value written in the condition and nValu the element's value, and each
        ' numeric case tests nValu against oValu. For example, ">" with oValu "200" and nValu
        ' "250" gives True. IsNumeric on oValu alone chooses the numeric path. Double.TryParse
        ' leaves 0 for text that is not a number, and a value that parses to exactly -1 makes the
        ' case False.
        Dim result As Boolean = False
        Select Case fh
            Case "≠"
                '不等于
                If IsNumeric(oValu) Then
                    Dim dblOldSize As Double = -1
                    Dim dblNewSize As Double = -1
                    Double.TryParse(oValu, dblOldSize)
                    Double.TryParse(nValu, dblNewSize)
                    If Not (dblOldSize = -1 OrElse dblNewSize = -1) Then
                        If Not dblNewSize = dblOldSize Then
                            result = True
                        End If
                    End If
                Else
                    ' Text inequality is the negation of ExistKeyStr, so "≠" with "*Wall" rejects
                    ' every value containing "Wall".
                    If Not ExistKeyStr(nValu, oValu) Then
                        result = True
                    End If
                End If
            ' The ordered comparisons have no text path: a non-numeric oValu leaves result False.
            Case "≤"
                '小于等于
                If IsNumeric(oValu) Then
                    Dim dblOldSize As Double = -1
                    Dim dblNewSize As Double = -1
                    Double.TryParse(oValu, dblOldSize)
                    Double.TryParse(nValu, dblNewSize)
                    If Not (dblOldSize = -1 OrElse dblNewSize = -1) Then
                        If dblNewSize <= dblOldSize Then
                            result = True
                        End If
                    End If
                End If
            Case "≥"
                '大于等于
                If IsNumeric(oValu) Then
                    Dim dblOldSize As Double = -1
                    Dim dblNewSize As Double = -1
                    Double.TryParse(oValu, dblOldSize)
                    Double.TryParse(nValu, dblNewSize)
                    If Not (dblOldSize = -1 OrElse dblNewSize = -1) Then
                        If dblNewSize >= dblOldSize Then
                            result = True
                        End If
                    End If
                End If
            Case "="
                '等于
                If IsNumeric(oValu) Then
                    Dim dblOldSize As Double = -1
                    Dim dblNewSize As Double = -1
                    Double.TryParse(oValu, dblOldSize)
                    Double.TryParse(nValu, dblNewSize)
                    If Not (dblOldSize = -1 OrElse dblNewSize = -1) Then
                        If dblOldSize = dblNewSize Then
                            result = True
                        End If
                    End If
                Else
                    result = ExistKeyStr(nValu, oValu)
                End If
            Case "<"
                '小于
                If IsNumeric(oValu) Then
                    Dim dblOldSize As Double = -1
                    Dim dblNewSize As Double = -1
                    Double.TryParse(oValu, dblOldSize)
                    Double.TryParse(nValu, dblNewSize)
                    If Not (dblOldSize = -1 OrElse dblNewSize = -1) Then
                        If dblNewSize < dblOldSize Then
                            result = True
                        End If
                    End If
                End If
            Case ">"
                If IsNumeric(oValu) Then
                    Dim dblOldSize As Double = -1
                    Dim dblNewSize As Double = -1
                    Double.TryParse(oValu, dblOldSize)
                    Double.TryParse(nValu, dblNewSize)
                    If Not (dblOldSize = -1 OrElse dblNewSize = -1) Then
                        If dblNewSize > dblOldSize Then
                            result = True
                        End If
                    End If
                End If
            ' An unknown or empty symbol falls through here and returns False.
            Case Else
        End Select

        Return result
    End Function
End Class
