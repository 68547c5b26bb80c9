' Decodes DXF text escapes, turning each \U+XXXX Unicode escape and each \M+NXXXX multibyte escape
' into one character. ConvertIt repeatedly finds the earliest escape in the remaining text and
' parses its hex pairs with ParseHex. It passes the bytes to BytesToChar, which either joins them
' into one UTF-16 code unit or decodes them through DecodeChar and DecodeString with a code page
' chosen by the N digit. Text with no converted escape is returned unchanged. ParseHex and
' ParseInt return fallback values instead of throwing on bad input.
Option Explicit On
Imports System.Text
Imports System.Globalization
Namespace DxfTextConvertLibrary
Public Class DxfTextConvert

    ''' <summary>
    ''' 转换text中包括\M+或\U+替换\M代码。
    ''' 如果汉字出现乱码，根据情况更改代码。
    ''' </summary>
    ''' <param name="text"></param>
    ''' <param name="byCodePage">byCodePage,True:汉字字符串还原为汉字，False:由joinBytes决定</param>
    ''' <param name="joinBytes">byCodePage为False时，joinBytes,False:汉字字符串还原为汉字，True:汉字字符乱码</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ConvertIt(ByVal text As String, ByVal byCodePage As Boolean, ByVal joinBytes As Boolean) As String
        Dim decoded As Char
        Dim result As String
        Dim replacedOnce As Boolean
        Dim rest As String
        result = String.Empty
        ' rest is the unprocessed tail; each pass appends the text before the escape and the
        ' decoded character to result, then cuts rest past the escape.
        rest = text
        replacedOnce = False
        decoded = Chr(0)
        Do
            Dim escapeLength, escapeIndex, codePageIndex, unusedIndex As Integer
            ' IndexOf finds only the first occurrence of each marker, so when both markers are
            ' present the earlier one is handled in this pass.
            escapeIndex = rest.IndexOf("\U+")
            codePageIndex = rest.IndexOf("\M+")
            unusedIndex = -1
            escapeLength = 0
            If (unusedIndex > -1) AndAlso ((unusedIndex < escapeIndex AndAlso escapeIndex > -1) OrElse (escapeIndex = -1)) AndAlso ((unusedIndex < codePageIndex AndAlso codePageIndex > -1) OrElse (codePageIndex = -1)) Then
                escapeIndex = unusedIndex
            ElseIf (escapeIndex <> -1) OrElse (codePageIndex <> -1) Then
                escapeLength = 5
                If codePageIndex > -1 Then
                    If (codePageIndex < escapeIndex AndAlso escapeIndex > -1) OrElse (escapeIndex = -1) Then
                        escapeIndex = codePageIndex
                        escapeLength = 6
                    End If
                End If
            End If
            ' Stops when no escape is left or the next one is too short to hold all its hex
            ' digits: a \U+ escape needs index + 7 to fit within rest, so "ab\U+4E" ends the loop
            ' while "ab\U+4E2D" is converted.
            If (escapeIndex = -1) OrElse (escapeIndex >= (rest.Length - ((2 + escapeLength) - 1))) Then
                ' The remaining tail is kept only if some escape was already converted. Otherwise
                ' result stays empty and the original is returned.
                If replacedOnce Then
                    result = (result & rest)
                End If
                Exit Do
            End If
            ' For \M+, the digit picks the code page in DecodeChar; a non-digit yields 0. The two hex
            ' pairs become the high and low bytes.
            If escapeLength > 0 Then
                Dim codePageId As Integer
                If escapeLength = 6 Then
                    codePageId = ParseInt(rest.Substring((escapeIndex + escapeLength) - 3, 1), 0)
                Else
                    codePageId = 0
                End If

                '执行转换的两句代码，如果这两句能转换成需要的汉字，则不用修改代码
                decoded = BytesToChar(ParseHex(rest.Substring(escapeIndex + escapeLength - 2, 2)), ParseHex(rest.Substring(escapeIndex + escapeLength, 2)), codePageId, escapeLength <> 6, byCodePage, joinBytes)

            Else
                Dim charsLeft, code As Integer

                Dim digits As String
                Dim length As Integer
                Dim i As Integer
                charsLeft = rest.Length - escapeIndex - 2
                '如果字符长度小于3，截取字符串。大于等于3截取3位。
                If charsLeft < 3 Then
                    digits = rest.Substring(escapeIndex + 2, charsLeft)
                Else
                    digits = rest.Substring(escapeIndex + 2, 3)
                End If
                length = digits.Length
                '从第二位开始检测，直到最后一位，若有非数字字符，则补Chr(0)
                For i = 1 To length - 1
                    If (digits.Chars(i) < "0"c) OrElse (digits.Chars(i) > "9"c) Then
                        digits += Chr(0)
                        Exit For
                    End If
                Next
                '将转换为Unicode代码，目的是检测截取的字符串是否为数字字符串，方便根据字符串长度计算需要移的位数
                If digits.Length = 3 Then
                    code = ParseInt(digits, Convert.ToInt32("?"c))
                Else
                    code = Convert.ToInt32("?"c)
                End If
                '检测确定需要移的位数
                escapeLength = Convert.ToInt32(code > 0) + Convert.ToInt32(code > 9) + Convert.ToInt32(code > 99)
                If (digits.Length > 2) AndAlso ((escapeLength = 0) OrElse (digits = String.Empty) OrElse (digits.Chars(1) = Chr(0))) Then
                    result += rest.Substring(0, escapeIndex - 1) '增加截取到result，\代码后两个字符
                    rest = rest.Substring(escapeIndex + 2, rest.Length - (escapeIndex + 2))
                    replacedOnce = True
                    Continue Do
                End If
                decoded = Convert.ToChar(code)

            End If
            '将decoded增加到result中
            result += rest.Substring(0, escapeIndex) + decoded
            ' Skip length is 2 plus escapeLength. For "\U+4E2D" that is 7.
            Dim escapeEnd As Integer = escapeIndex + 2 + escapeLength
            If ((rest.Length - escapeEnd) < 0) Then
                Exit Do
            End If
            rest = rest.Substring(escapeEnd, rest.Length - escapeEnd)
            replacedOnce = True
        Loop
        ' Whitespace-only output also counts as empty here, so it too yields the original text.
        If result.Trim() = String.Empty Then
            Return text
        End If
        Return result
    End Function

    ''' <summary>
    ''' \U+ always takes the direct path (isUnicode True). \M+ is decoded through a code page when
    ''' ConvertIt's byCodePage is True or its joinBytes is False. Otherwise the bytes form one UTF-16 unit,
    ''' so 4E and 2D give U+4E2D.
    ''' </summary>
    Friend Shared Function BytesToChar(ByVal highByte As Byte, ByVal lowByte As Byte, ByVal codePageId As Integer, ByVal isUnicode As Boolean, ByVal byCodePage As Boolean, ByVal joinBytes As Boolean) As Char
        If Not isUnicode AndAlso (byCodePage OrElse Not joinBytes) Then
            Return DecodeChar(highByte, lowByte, codePageId)
        End If
        Return Convert.ToChar((CInt(highByte) << 8) Or lowByte)

    End Function

    ''' <summary>
    ''' Maps the \M+ digit to a code page: 1 to 932, 2 to 950, 3 to 949 and 5 to 936. Any other
    ''' digit, including the 0 from a non-digit, uses code page 0.
    ''' </summary>
    Friend Shared Function DecodeChar(ByVal highByte As Byte, ByVal lowByte As Byte, ByVal codePageId As Integer) As Char
        Dim codePage As Integer
        Select Case codePageId
            Case 1
                codePage = 932
            Case 2
                codePage = 950
            Case 3
                codePage = 949
            Case 5
                codePage = 936
            Case Else
                codePage = 0
        End Select

        ' The two bytes are decoded together as one sequence and only the first resulting
        ' character is kept; an empty decode gives Chr(0).
        Dim buffer As Byte() = New Byte() {highByte, lowByte}
        Dim str As String = DecodeString(buffer, codePage)
        If str <> String.Empty Then
            Return str.Chars(0)
        End If
        Return Chr(0)

    End Function

    Public Shared Function DecodeString(ByVal bytes As Byte(), ByVal codePage As Integer) As String
        Dim enc As Encoding = Encoding.GetEncoding(codePage)
        ' The array is sized by GetCharCount over the whole buffer before decoding into it, so the
        ' string holds exactly the decoded characters; an empty byte array gives an empty string.
        Dim chars As Char() = New Char(enc.GetCharCount(bytes) - 1) {}
        enc.GetChars(bytes, 0, bytes.Length, chars, 0)
        Return New String(chars)
    End Function

    ''' <summary>
    ''' Nothing, blank or unparsable text gives 0, and the literal VDDIM_DEFAULT gives 1. Two hex
    ''' digits yield at most 255, so ConvertIt's results fit the Byte parameters of BytesToChar.
    ''' </summary>
    Friend Shared Function ParseHex(ByVal text As String) As ULong
        If (text Is Nothing) Then
            Return CULng(0)
        End If
        text = text.Trim()
        Try
            If (text = String.Empty) Then
                Return CULng(0)
            End If
            If (text = "VDDIM_DEFAULT") Then
                Return CULng(1)
            End If
            Return ULong.Parse(text, NumberStyles.AllowHexSpecifier)
        Catch ex As Exception
            Return CULng(0)
        End Try
    End Function

    ''' <summary>
    ''' Parses decimal, returning defaultValue for blank or unparsable text.
    ''' </summary>
    Friend Shared Function ParseInt(ByVal text As String, ByVal defaultValue As Integer) As Integer
        text = text.Trim()
        Try
            If (text = String.Empty) Then
                Return defaultValue
            End If
            ' Convert.ToInt32 reads decimal only, so a hex digit such as "A" falls back to
            ' defaultValue.
            Return Convert.ToInt32(text)
        Catch ex As Exception
            Return defaultValue
        End Try
    End Function
End Class
End Namespace
