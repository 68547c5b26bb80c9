Option Explicit On
Imports System.Text
Imports System.Globalization
Namespace DxfTextConvertLibrary
''' <summary>
''' Decodes \U+XXXX and \M+NXXXX escapes found in DXF text.
''' </summary>
Public Class DxfTextConvert

    ''' <summary>
    ''' 转换text1中包括\M+或\U+替换\M代码。
    ''' 如果汉字出现乱码，根据情况更改代码。
    ''' </summary>
    ''' <param name="text1"></param>
    ''' <param name="flag1">flag1,True:汉字字符串还原为汉字，False:由flag2决定</param>
    ''' <param name="flag2">flag1为False时，flag2,False:汉字字符串还原为汉字，True:汉字字符乱码</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ConvertIt(ByVal text1 As String, ByVal flag1 As Boolean, ByVal flag2 As Boolean) As String
        Dim num1 As Char
        Dim text2 As String
        Dim flag3 As Boolean
        Dim text3 As String
        text2 = String.Empty
        text3 = text1
        flag3 = False
        num1 = Chr(0)
        Do
            Dim num2, num3, num4, num5 As Integer
            num3 = text3.IndexOf("\U+")
            num4 = text3.IndexOf("\M+")
            num5 = -1
            num2 = 0
            If (num5 > -1) AndAlso ((num5 < num3 AndAlso num3 > -1) OrElse (num3 = -1)) AndAlso ((num5 < num4 AndAlso num4 > -1) OrElse (num4 = -1)) Then
                num3 = num5
            ElseIf (num3 <> -1) OrElse (num4 <> -1) Then
                ' The value 5 is the length after the backslash and letter: "+", then 4 hex
                ' digits. \M+ takes 6: "+", a code-page digit, and 4 hex digits.
                num2 = 5
                If num4 > -1 Then
                    If (num4 < num3 AndAlso num3 > -1) OrElse (num3 = -1) Then
                        num3 = num4
                        num2 = 6
                    End If
                End If
            End If
            ' Stops when no escape remains, or when too few characters follow for a complete
            ' escape.
            If (num3 = -1) OrElse (num3 >= (text3.Length - ((2 + num2) - 1))) Then
                ' The remaining tail is kept only if some escape was already converted. Otherwise
                ' text2 stays empty and the original is returned.
                If flag3 Then
                    text2 = (text2 & text3)
                End If
                Exit Do
            End If
            ' For \M+, the digit picks the code page in N2; a non-digit yields 0. The two hex
            ' pairs become the high and low bytes.
            If num2 > 0 Then
                Dim num15 As Integer
                If num2 = 6 Then
                    num15 = XTrim(text3.Substring((num3 + num2) - 3, 1), 0)
                Else
                    num15 = 0
                End If

                '执行转换的两句代码，如果这两句能转换成需要的汉字，则不用修改代码
                num1 = N1(Trim2(text3.Substring(num3 + num2 - 2, 2)), Trim2(text3.Substring(num3 + num2, 2)), num15, num2 <> 6, flag1, flag2)

            Else
                Dim num11, num12 As Integer
                Dim str3 As String

                Dim text4 As String
                Dim length As Integer
                Dim i As Integer
                num11 = text3.Length - num3 - 2
                '如果字符长度小于3，截取字符串。大于等于3截取3位。
                If num11 < 3 Then
                    text4 = text3.Substring(num3 + 2, num11)
                Else
                    text4 = text3.Substring(num3 + 2, 3)
                End If
                length = text4.Length
                '从第二位开始检测，直到最后一位，若有非数字字符，则补Chr(0)
                For i = 1 To length - 1
                    If (text4.Chars(i) < "0"c) OrElse (text4.Chars(i) > "9"c) Then
                        text4 += Chr(0)
                        Exit For
                    End If
                Next
                '将转换为Unicode代码，目的是检测截取的字符串是否为数字字符串，方便根据字符串长度计算需要移的位数
                If text4.Length = 3 Then
                    num12 = XTrim(text4, Convert.ToInt32("?"c))
                Else
                    num12 = Convert.ToInt32("?"c)
                End If
                '检测确定需要移的位数
                num2 = Convert.ToInt32(num12 > 0) + Convert.ToInt32(num12 > 9) + Convert.ToInt32(num12 > 99)
                If (text4.Length > 2) AndAlso ((num2 = 0) OrElse (text4 = String.Empty) OrElse (text4.Chars(1) = Chr(0))) Then
                    text2 += text3.Substring(0, num3 - 1) '增加截取到text2，\代码后两个字符
                    str3 = text3.Substring(num3 + 2, text3.Length - (num3 + 2))
                    text3 = str3
                    flag3 = True
                    Continue Do
                End If
                num1 = Convert.ToChar(num12)

            End If
            '将num1增加到text2中
            text2 += text3.Substring(0, num3) + num1
            ' Skip length is 2 plus num2. For "\U+4E2D" that is 7.
            Dim num17 As Integer = num3 + 2 + num2
            If ((text3.Length - num17) < 0) Then
                Exit Do
            End If
            text3 = text3.Substring(num17, text3.Length - num17)
            flag3 = True
        Loop
        ' Text with no escapes, or a result that is only whitespace, returns the input unchanged.
        If text2.Trim() = String.Empty Then
            Return text1
        End If
        Return text2
    End Function

    ''' <summary>
    ''' \U+ always takes the direct path (flag1 True). \M+ is decoded through a code page when
    ''' ConvertIt's flag1 is True or its flag2 is False. Otherwise the bytes form one UTF-16 unit,
    ''' so 4E and 2D give U+4E2D.
    ''' </summary>
    Friend Shared Function N1(ByVal num1 As Byte, ByVal num2 As Byte, ByVal num3 As Integer, ByVal flag1 As Boolean, ByVal flag2 As Boolean, ByVal flag3 As Boolean) As Char
        If Not flag1 AndAlso (flag2 OrElse Not flag3) Then
            Return N2(num1, num2, num3)
        End If
        Return Convert.ToChar((CInt(num1) << 8) Or num2)

    End Function

    Friend Shared Function N2(ByVal num3 As Byte, ByVal num4 As Byte, ByVal num1 As Integer) As Char
        Dim num2 As Integer
        ' 932 is Shift-JIS, 950 is Big5, 949 is Korean and 936 is GBK. Code page 0 asks for the
        ' system default ANSI encoding.
        Select Case num1
            Case 1
                num2 = 932
            Case 2
                num2 = 950
            Case 3
                num2 = 949
            Case 5
                num2 = 936
            Case Else
                num2 = 0
        End Select

        Dim buffer As Byte() = New Byte() {num3, num4}
        Dim str As String = N3(buffer, num2)
        ' Returns Chr(0) when the bytes decode to nothing.
        If str <> String.Empty Then
            Return str.Chars(0)
        End If
        Return Chr(0)

    End Function

    Public Shared Function N3(ByVal buffer1 As Byte(), ByVal num1 As Integer) As String
        Dim enc As Encoding = Encoding.GetEncoding(num1)
        Dim chars As Char() = New Char(enc.GetCharCount(buffer1) - 1) {}
        enc.GetChars(buffer1, 0, buffer1.Length, chars, 0)
        Return New String(chars)
    End Function

    ''' <summary>
    ''' Parses hex, so "4E" gives 78. Nothing, blank or invalid text gives 0, and "VDDIM_DEFAULT"
    ''' gives 1.
    ''' </summary>
    Friend Shared Function Trim2(ByVal text1 As String) As ULong
        If (text1 Is Nothing) Then
            Return CULng(0)
        End If
        text1 = text1.Trim()
        Try
            If (text1 = String.Empty) Then
                Return CULng(0)
            End If
            If (text1 = "VDDIM_DEFAULT") Then
                Return CULng(1)
            End If
            Return ULong.Parse(text1, NumberStyles.AllowHexSpecifier)
        Catch ex As Exception
            Return CULng(0)
        End Try
    End Function

    ''' <summary>
    ''' Parses decimal, returning num1 for blank or unparsable text.
    ''' </summary>
    Friend Shared Function XTrim(ByVal text1 As String, ByVal num1 As Integer) As Integer
        text1 = text1.Trim()
        Try
            If (text1 = String.Empty) Then
                Return num1
            End If
            Return Convert.ToInt32(text1)
        Catch ex As Exception
            Return num1
        End Try
    End Function
End Class
End Namespace
