''' <summary>
''' Holds a record of public fields for a formula row (ids, a floor range, names, formula text and a
''' Single result), plus a cleaner for arithmetic expression strings. ClearZero strips spaces and
''' removes zero terms together with the operator tied to them. It repeats that pass while IshaveKH
''' finds an emptied bracket pair and turns it into "0". It then unwraps brackets that hold only a
''' number and folds "+-" into "-". The helpers share no fields; each rewrites the ByRef string in
''' place, so the call order in ClearZero decides the result.
''' </summary>
Public Class CountRecClass
  
    Public pid As Integer
    Public floorfrom As Integer
    Public floorto As Integer
    Public papername As String
    Public cptclass As String
    Public fno As Integer
    Public fid As Integer
    Public name As String
    Public position As String
    Public formula As String
    Public result As Single
    Public pfid As Integer
    Public orderid As Integer
End Class

Public Class ClearZeroClass
   
    ''' <summary>
    ''' For example, "1 + 0 - 2" loses its space in ClearKZH, then loses the zero and the "+" before
    ''' it in ClearJss, giving "1-2".
    ''' </summary>
    Public Shared Function ClearZero(ByVal str As String) As String


        '清除计算数据中多余的0 和　减号前的＋号
        '//运算式中的空格
        ClearL(str)
        '//清除括号中的0
        While IshaveKH(str)
            ' Removing a bracketed zero leaves an empty pair. "1+(0)" becomes "1+()", IshaveKH
            ' turns that into "1+0", and this pass yields "1". The loop stops once no "[]" or "()"
            ' remains.
            ClearL(str)
        End While
        '清除只包含数字的括号
        ClearKH(str)
        '清除运算加减符号
        ClearJH(str)
        Return str
    End Function

    Private Shared Sub ClearJH(ByRef str As String)
        Dim restr As String = str
        If restr.Contains("+-") Then
            ' Replace rewrites every "+-" at once. Pairs such as "-+" or "--" pass through
            ' unchanged.
            restr = restr.Replace("+-", "-")
        End If
        str = restr

    End Sub
    ''' <summary>
    ''' A "(" or "[" followed only by digits and dots up to its closer is emitted without the pair,
    ''' so "(12)+[3.5]" becomes "12+3.5". At any other character the opener is kept and copying
    ''' resumes from there. Because of this, in "((3))" only the inner pair goes.
    ''' </summary>
    Private Shared Sub ClearKH(ByRef str As String)
        Dim restr As String = ""
        Dim newstr As String = ""
        For i As Integer = 0 To str.Length - 1
            newstr = str.Substring(i, 1)
            If newstr = "(" Then

                Dim mystr As String = "("
                For j As Integer = i + 1 To str.Length - 1
                    If str.Substring(j, 1) = "." Then
                        mystr = mystr + str.Substring(j, 1)
                    ElseIf IsNumeric(str.Substring(j, 1)) Then
                        mystr = mystr + str.Substring(j, 1)
                    ElseIf str.Substring(j, 1) = ")" Then
                        mystr = mystr.Substring(1, mystr.Length - 1)
                        ' Moving the counter to the closer makes the outer For step past it, so
                        ' the closer is not copied.
                        i = j
                        restr += mystr
                        Exit For
                    Else
                        restr += newstr
                        Exit For
                    End If
                Next
            ElseIf newstr = "[" Then

                Dim mystr As String = "["
                For j As Integer = i + 1 To str.Length - 1
                    If str.Substring(j, 1) = "." Then
                        mystr = mystr + str.Substring(j, 1)
                    ElseIf IsNumeric(str.Substring(j, 1)) Then
                        mystr = mystr + str.Substring(j, 1)
                    ElseIf str.Substring(j, 1) = "]" Then
                        mystr = mystr.Substring(1, mystr.Length - 1)
                        i = j
                        restr += mystr
                        Exit For
                    Else
                        restr += newstr
                        Exit For
                    End If
                Next
            Else
                restr += newstr
            End If

        Next
        str = restr
    End Sub
    Private Shared Sub ClearL(ByRef str As String)
        '////清除所有的空格，清除多余的0
        ClearKZH(str)
        ClearJss(str)
    End Sub
    Private Shared Sub ClearKZH(ByRef str As String)
        If str = "" Then Exit Sub

        Dim restr As String = ""
        Dim newstr As String = ""

        For i As Integer = 0 To str.Length - 1

            newstr = str.Substring(i, 1)
            ' Only the plain space character is dropped; tabs and other whitespace are kept.
            If newstr = " " Then
                Continue For
            Else
                restr += newstr
            End If
        Next
        str = restr
    End Sub
    Private Shared Sub ClearJss(ByRef restr As String)
        ' The ByRef parameter is rebuilt from empty as the output, while the local copy is the
        ' input being scanned.
        Dim str As String = restr
        restr = ""
        Dim newstr As String = ""
        Dim jstr As String = ""
        Dim allstr As String = ""
        Dim hzstr As String = ""

        For i As Integer = 0 To str.Length - 1
            newstr = str.Substring(i, 1)

            ' A zero is treated as a term only when neither neighbour is a digit or a dot. Zeros
            ' inside numbers such as 10, 0.5 or 3.0 are copied like any other character.
            If newstr = "0" Then
                If i = 0 Then
                    '这里控制最前面的0,如0/1
                    If i < str.Length - 1 Then
                        Dim nextstr As String = str.Substring(i + 1, 1)

                        '如果下一位不是数字或小数点
                        If Not IsNumeric(nextstr) AndAlso nextstr <> "." Then
                            allstr = str.Substring(i, str.Length - i)
                            hzstr = GetHZsubStr(allstr)
                            ' For "0×3+1", GetHZsubStr measures "×3". Adding that length here,
                            ' plus the For step, skips the zero and its operand, leaving "+1".
                            i = i + hzstr.Length
                        Else
                            restr += newstr
                        End If
                    Else
                        ' A lone "0" ends here with an empty output.
                        Exit For
                    End If


                Else
                    '脱除中间的0,如1 + 0 -1
                    If i < str.Length - 1 Then
                        Dim Nextstr As String = str.Substring(i + 1, 1)
                        Dim CurrentStr As String = restr.Substring(restr.Length - 1, 1)
                        If Not IsNumeric(CurrentStr) AndAlso CurrentStr <> "." AndAlso
                            Not IsNumeric(Nextstr) AndAlso Nextstr <> "." Then
                            ' GetPresubStr needs the zero appended to find its left operator. For
                            ' "1+2×0-3" it returns "+2×", restr "1+2×" shrinks to "1", and the
                            ' output becomes "1-3".
                            jstr = restr + "0"
                            CurrentStr = GetPresubStr(jstr)
                            restr = restr.Substring(0, restr.Length - CurrentStr.Length)
                            allstr = str.Substring(i, str.Length - i)
                            hzstr = GetHZsubStr(allstr)
                            i = i + hzstr.Length
                        Else
                            restr += newstr
                        End If
                    Else
                        '脱除末尾的0,如1+0
                        If i = str.Length - 1 Then
                            Dim CurrentStr As String = restr.Substring(restr.Length - 1, 1)
                            If Not IsNumeric(CurrentStr) AndAlso CurrentStr <> "." Then

                                jstr = restr + "0"
                                ' A trailing zero term removes only what precedes it, so "1+0"
                                ' ends as "1".
                                hzstr = GetPresubStr(jstr)
                                restr = restr.Substring(0, restr.Length - hzstr.Length)
                            Else
                                restr += newstr
                            End If

                        Else
                            Continue For
                        End If

                    End If


                End If

            Else
                restr += newstr
            End If

        Next

    End Sub
    ''' <summary>
    ''' Given text ending in a zero, returns the characters before it that belong to that zero.
    ''' Before a "+" or "-" it returns that lone sign. Before a "×" it returns the whole left
    ''' operand with the "×", walking back to an unmatched opening bracket (excluded) or a sign at
    ''' depth zero (included). Any other preceding character gives an empty string.
    ''' </summary>
    Private Shared Function GetPresubStr(ByVal str As String) As String
        '' 获取前置符号
        Dim subjstr As String = ""
        If str = "" OrElse str.Length = 1 Then
            Return subjstr
        End If

        Dim jstr As String = str.Substring(str.Length - 2, 1)
        If jstr = "+" Or jstr = "-" Then
            subjstr = jstr
            Return subjstr
        End If

        If jstr = "×" Then
            subjstr += jstr
            Dim substr As String = ""
            Dim fmn As Integer = 0
            Dim fmn2 As Integer = 0
            Dim fmn3 As Integer = 0
            ' Walking leftward, each closer raises its depth counter and each opener lowers it, so
            ' signs inside nested groups do not end the operand.
            For i As Integer = 3 To str.Length
                substr = str.Substring(str.Length - i, 1)
                subjstr = substr + subjstr
                If substr = "]" Then
                    fmn = fmn + 1
                ElseIf substr = ")" Then
                    fmn2 = fmn2 + 1
                ElseIf substr = "】" Then
                    fmn3 = fmn3 + 1
                ElseIf substr = "[" Then
                    If fmn = 0 Then
                        '到[之前全是数字或小数点，去掉*前面的0
                        subjstr = subjstr.Substring(1, subjstr.Length - 1)
                        Return subjstr
                    Else
                        fmn = fmn - 1
                    End If
                ElseIf substr = "(" Then
                    If (fmn2 = 0) Then
                        subjstr = subjstr.Substring(1, subjstr.Length - 1)
                        Return subjstr
                    Else
                        fmn2 = fmn2 - 1
                    End If
                ElseIf substr = "【" Then
                    If (fmn3 = 0) Then
                        subjstr = subjstr.Substring(1, subjstr.Length - 1)
                        Return subjstr
                    Else
                        fmn3 = fmn3 - 1
                    End If
                ElseIf substr = "+" Or substr = "-" Then
                    If fmn = 0 AndAlso fmn2 = 0 AndAlso fmn3 = 0 Then
                        Return subjstr
                    End If

                End If
            Next
        End If


        Return subjstr
    End Function
    ''' <summary>
    ''' Given text starting with a zero, returns what follows it that belongs to that zero. Before
    ''' "+" or "-" it returns nothing. For "×" or "/" it returns the operator and right operand, up
    ''' to a depth-zero sign or an unmatched closer, both excluded. The caller uses only the length.
    ''' </summary>
    Private Shared Function GetHZsubStr(ByVal str As String) As String
        Dim subjstr As String = ""
        If str = "" Or str.Length = 1 Then
            Return subjstr
        End If
        Dim jstr As String = str.Substring(1, 1)
        If jstr = "+" Or jstr = "-" Then
            Return subjstr
        End If

        If jstr = "×" Or jstr = "/" Then
            subjstr += jstr
            Dim substr As String = ""
            Dim fmn As Integer = 0
            Dim fmn2 As Integer = 0
            Dim fmn3 As Integer = 0
            For i As Integer = 2 To str.Length - 1

                substr = str.Substring(i, 1)
                subjstr += substr


                If substr = "[" Then
                    fmn = fmn + 1
                ElseIf substr = "(" Then
                    fmn2 = fmn2 + 1
                ElseIf substr = "【" Then
                    fmn3 = fmn3 + 1
                ElseIf substr = "]" Then
                    If fmn = 0 Then
                        '到]之前全是数字或小数点，去掉*后面的0
                        subjstr = subjstr.Substring(0, subjstr.Length - 1)
                        Return subjstr
                    Else
                        fmn = fmn - 1
                    End If
                ElseIf substr = ")" Then
                    If (fmn2 = 0) Then
                        subjstr = subjstr.Substring(0, subjstr.Length - 1)
                        Return subjstr
                    Else
                        fmn2 = fmn2 - 1
                    End If
                ElseIf substr = "】" Then
                    If (fmn3 = 0) Then
                        subjstr = subjstr.Substring(0, subjstr.Length - 1)
                        Return subjstr
                    Else
                        fmn3 = fmn3 - 1
                    End If
                ElseIf substr = "+" Or substr = "-" Then
                    If fmn = 0 AndAlso fmn2 = 0 AndAlso fmn3 = 0 Then
                        subjstr = subjstr.Substring(0, subjstr.Length - 1)
                        Return subjstr
                    End If

                End If
            Next
        Else
            Return ""
        End If

        Return subjstr
    End Function


    ''' <summary>
    ''' Besides returning the flag, it rewrites the ByRef string, turning every "[]" and "()" into
    ''' "0" for the next ClearL pass.
    ''' </summary>
    Private Shared Function IshaveKH(ByRef restr As String) As Boolean
        Dim i1 As Integer = restr.IndexOf("[]")
        Dim i2 As Integer = restr.IndexOf("()")
        If i1 = -1 AndAlso i2 = -1 Then
            Return False
        End If

        restr = restr.Replace("[]", "0")
        restr = restr.Replace("()", "0")

        Return True
    End Function

End Class
