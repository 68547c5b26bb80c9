' Evaluates arithmetic formula strings through DataTable.Compute, either as given or after
' swapping variable names for values from a Collection or Dictionary. The substituting overloads
' call SplitExpress to cut the formula into operand and operator tokens, rebuild it token by
' token, then compute it. IIFCompute instead evaluates an expression column over a one-row table
' whose Name column holds a supplied value.
Imports System.Text.RegularExpressions


Public Class JSSRegexClass
    ''' <summary>
    ''' 加载公式
    ''' </summary>
    ''' <param name="jss">公式</param>
    ''' <param name="IsSucceed">是否成功</param>
    Public Shared Function LoadRegex(jss As String, ByRef IsSucceed As Boolean) As Double
        Dim dt As New DataTable
        Dim jsgs As String = jss
        Dim result = Nothing
        IsSucceed = True
        Try
            ' An empty filter is passed, and any parse or evaluation error turns into IsSucceed
            ' False with a result of 0.
            result = dt.Compute(jsgs, "")
        Catch ex As Exception
            IsSucceed = False
            result = 0
        End Try
        dt.Dispose()
        Return result
    End Function
    Public Shared Function LoadRegex(jss As String, col As Collection, ByRef jsgs As String) As Double
        Dim dt As New DataTable
        Dim setcoll = col
        jsgs = ""
        ' The token list can hold Nothing entries wherever an operator follows another operator or
        ' starts the formula, and those entries are skipped below.
        Dim explist = SplitExpress(jss)
        For i As Integer = 0 To explist.Count - 1
            If explist(i) IsNot Nothing Then
                If IsNumeric(explist(i).ToString) Then
                    jsgs = jsgs & explist(i).ToString
                Else
                    ' Lookup is by Collection key, so any non-numeric token that is a key
                    ' (operators included) is replaced by its value's text, and any other token is
                    ' copied unchanged.
                    If setcoll.Contains(explist(i).ToString) Then
                        jsgs = jsgs & setcoll(explist(i).ToString).ToString
                    Else
                        jsgs = jsgs & explist(i).ToString
                    End If

                End If

            End If
        Next

        If jsgs Is Nothing Then
            Return 0
        End If
        Dim jsgss As String = jsgs
        Dim result = Nothing
        Try
            result = dt.Compute(jsgss, "")
        Catch ex As Exception
            ' This overload signals a failed evaluation with NaN, unlike the first overload's 0.
            result = Double.NaN
        End Try
        dt.Dispose()
        Return result

    End Function
    Public Shared Function LoadRegex(jss As String, col As Dictionary(Of String, String), ByRef jsgs As String) As Double
        Dim dt As New DataTable
        Dim setcoll = col
        jsgs = ""
        Dim explist = SplitExpress(jss)
        For i As Integer = 0 To explist.Count - 1
            If explist(i) IsNot Nothing Then
                If IsNumeric(explist(i).ToString) Then
                    jsgs = jsgs & explist(i).ToString
                Else
                    ' Dictionary keys are matched exactly, so a token such as "a " with a trailing
                    ' space will not find key "a".
                    If setcoll.ContainsKey(explist(i).ToString) Then
                        jsgs = jsgs & setcoll(explist(i).ToString).ToString
                    Else
                        jsgs = jsgs & explist(i).ToString
                    End If

                End If

            End If
        Next
        If jsgs Is Nothing Then
            Return 0
        End If
        Dim jsgss As String = jsgs
        Dim result = Nothing
        Try
            result = dt.Compute(jsgss, "")
        Catch ex As Exception
            result = Double.NaN
        End Try
        Return result
    End Function

    Public Shared Function isOperateors(input As String) As Boolean


        ' Only single characters are compared, because SplitExpress passes one character at a
        ' time.
        If input = "+" Or input = "-" Or input = "*" Or input = "/" Or input = "(" Or input = ")" Or input = "^" Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' 去除括号
    ''' </summary>
    Public Shared Function GetRepBracket(str As String) As String
        ' The character class also matches the pipe character, so "|" is removed as well as both
        ' brackets.
        Dim reg As New Regex("[\(|\)]")
        Return reg.Replace(str, "")
    End Function
    ''' <summary>
    ''' 把公式分格
    ''' </summary>
    Public Shared Function SplitExpress(express As String) As List(Of String)
        Dim result As New List(Of String)
        Dim opertor As String = String.Empty
        Dim exparr = express.ToArray()
        Dim num As Integer = 0
        Dim st As Integer = 0
        Dim token As String = Nothing
        ' For example, "(a+b)*2" yields Nothing, "(", "a", "+", "b", ")", Nothing, "*", "2";
        ' multi-character operands such as "12.5" stay whole.
        Do While (st < express.Length)

            If isOperateors(exparr(st).ToString) Then
                opertor = exparr(st)
                result.Add(token)
                token = Nothing
                result.Add(opertor)
            Else
                token += exparr(st).ToString
                ' The final operand has no operator after it to flush it, so it is added here at
                ' the end of the input.
                If (st + 1) = express.Length Then
                    result.Add(token)
                End If
                num += 1
            End If
            st += 1
        Loop
        Return result
    End Function

    ''' <summary>
    ''' 公式分割
    ''' </summary>
    Public Shared Function JssFunSplit(jss As String, ochar As String) As String()
        ' For example, "MAX(a,b)" with ochar "MAX(" becomes "a,b)", then "a,b", then {"a","b"}; if
        ' nothing remains after the removal, Substring throws.
        jss = jss.Replace(ochar, "")
        jss = jss.Substring(0, jss.Length - 1)
        Dim Vars() = jss.Split(",")

        Return Vars
    End Function
    ''' <summary>
    ''' 计算IIF条件
    ''' </summary>
    Public Shared Function IIFCompute(jss As String, val As String)
        Try
            Dim dt As New DataTable()
            dt.Columns.Add("Name", GetType(String))
            Dim dr As DataRow = dt.NewRow
            dr("Name") = val
            dt.Rows.Add(dr)
            ' The expression column is added after the row, and its expression can reference Name,
            ' so reading row 0's "nn" evaluates jss against val; any error returns "".
            Dim col As New DataColumn("nn", GetType(Object))
            dt.Columns.Add(col)
            col.Expression = jss
            Dim Result = Nothing
            Result = dt(0)("nn")
            Return Result
        Catch ex As Exception
            Return ""
        End Try

    End Function

End Class
