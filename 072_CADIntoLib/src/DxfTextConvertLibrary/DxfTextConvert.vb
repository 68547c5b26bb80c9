Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System.Text
Imports System.Globalization

Namespace DxfTextConvertLibrary
Public Class DxfTextConvert

#Region " Convert "

    '文字转换函数
    '输入：传入一个需要转换的字符串
    '输出：转换完成的字符串
    Public Shared Function ConvertIt(ByVal text As String, ByVal byCodePage As Boolean, ByVal joinBytes As Boolean) As String

        Dim decoded As Char
        Dim result As String = String.Empty
        Dim rest As String = text
        Dim replacedOnce As Boolean = False
        decoded = Chr(0)
        While True
            Dim escapeIndex As Integer = rest.IndexOf("\U+")
            Dim codePageIndex As Integer = rest.IndexOf("\M+")
            Dim unusedIndex As Integer = -1
            Dim escapeLength As Integer = 0
            ' unusedIndex stays -1, so this branch never runs. Whichever of \U+ and \M+ comes first is
            ' decoded next.
            If unusedIndex > -1 AndAlso (unusedIndex < escapeIndex AndAlso escapeIndex > -1 OrElse escapeIndex = -1) AndAlso (unusedIndex < codePageIndex AndAlso codePageIndex > -1 OrElse codePageIndex = -1) Then
                escapeIndex = unusedIndex
            ElseIf escapeIndex <> -1 OrElse codePageIndex <> -1 Then
                escapeLength = 5
                If codePageIndex > -1 AndAlso (codePageIndex < escapeIndex AndAlso escapeIndex > -1 OrElse escapeIndex = -1) Then
                    escapeIndex = codePageIndex
                    escapeLength = 6
                End If
            End If
            ' Stops when no escape is left or the nearest one is cut short by the end of the text.
            ' A \U+ escape needs escapeIndex + 7 <= Length, so "\U+0041" at index 0 (length 7) is
            ' decoded.
            If escapeIndex = -1 OrElse escapeIndex >= rest.Length - (2 + escapeLength - 1) Then
                If replacedOnce Then
                    result = result & rest
                End If
                Exit While
            End If
            If escapeLength > 0 Then
                Dim codePageId As Integer
                If escapeLength = 6 Then
                    ' For \M+ the single digit right after the plus sign picks the code page. A
                    ' blank or non-numeric digit gives 0.
                    codePageId = ParseInt(rest.Substring(escapeIndex + escapeLength - 3, 1), 0)
                Else
                    codePageId = 0
                End If
                ' The escape length after the backslash and letter (5 for \U+, 6 for \M+) locates
                ' the two hex byte pairs. "\U+4E2D" gives 0x4E and 0x2D, which BytesToChar joins into code
                ' unit 0x4E2D.
                decoded = BytesToChar(CByte(ParseHex(rest.Substring(escapeIndex + escapeLength - 2, 2))), CByte(ParseHex(rest.Substring(escapeIndex + escapeLength, 2))), codePageId, escapeLength <> 6, byCodePage, joinBytes)
            Else
                Dim code As Integer
                Dim charsLeft As Integer = rest.Length - escapeIndex - 2
                Dim i, length As Integer
                Dim digits As String
                If charsLeft < 3 Then
                    digits = rest.Substring(escapeIndex + 2, charsLeft)
                Else
                    digits = rest.Substring(escapeIndex + 2, 3)
                End If
                length = digits.Length
                For i = 1 To length - 1
                    If digits.Chars(i) < "0"c OrElse digits.Chars(i) > "9"c Then
                        digits = digits & Chr(0)
                        Exit For
                    End If
                Next
                If digits.Length = 3 Then
                    code = ParseInt(digits, Asc("?"))
                Else
                    code = Asc("?")
                End If
                escapeLength = Convert.ToInt32(code > 0) + Convert.ToInt32(code > 9) + Convert.ToInt32(code > 99)
                If digits.Length <= 2 OrElse (escapeLength <> 0 AndAlso digits <> String.Empty AndAlso digits.Chars(1) <> Chr(0)) Then
                    decoded = Convert.ToChar(code)
                Else
                    result = result & rest.Substring(0, escapeIndex - 1)
                    Dim afterLetter As Integer = escapeIndex + 2
                    rest = rest.Substring(afterLetter, rest.Length - afterLetter)
                    replacedOnce = True
                    Continue While
                End If
            End If
            ' Keeps the text before the escape, adds the decoded character, and drops the whole
            ' escape of 2 + escapeLength characters.
            result = result & rest.Substring(0, escapeIndex) & decoded
            Dim escapeEnd As Integer = escapeIndex + 2 + escapeLength
            If rest.Length - escapeEnd < 0 Then
                Exit While
            End If
            rest = rest.Substring(escapeEnd, rest.Length - escapeEnd)
            replacedOnce = True
        End While
        ' A result that is empty or only whitespace returns the original text, so input without
        ' escapes comes back unchanged.
        If result.Trim = String.Empty Then
            ConvertIt = text
        Else
            ConvertIt = result
        End If

    End Function

    Friend Shared Function BytesToChar(ByVal highByte As Byte, ByVal lowByte As Byte, ByVal codePageId As Integer, ByVal isUnicode As Boolean, ByVal byCodePage As Boolean, ByVal joinBytes As Boolean) As Char
        ' Unicode escapes are always joined directly. \M+ escapes go through a code page when
        ' ConvertIt's byCodePage is True or its joinBytes is False.
        If Not (isUnicode OrElse Not (byCodePage OrElse Not joinBytes)) Then
            Return DecodeChar(highByte, lowByte, codePageId)
        End If
        Return Convert.ToChar((CInt(highByte) << 8) Or lowByte)
    End Function

    ''' <summary>
    ''' Code page digits outside 1, 2, 3 and 5 use 0, which Encoding.GetEncoding maps to the system
    ''' default code page. If nothing decodes, ChrW(0) is returned.
    ''' </summary>
    Friend Shared Function DecodeChar(ByVal highByte As Byte, ByVal lowByte As Byte, ByVal codePageId As Integer) As Char
        Dim codePage As Integer
        Select Case codePageId
            Case 1
                codePage = 932
            Case 2
                codePage = 950   '  Big 5
            Case 3
                codePage = 949
            Case 5
                codePage = 936
            Case Else
                codePage = 0
        End Select
        Dim text As String = DecodeString(New Byte() {highByte, lowByte}, codePage)
        If text <> String.Empty Then
            Return text.Chars(0)
        Else
            Return ChrW(0)
        End If
    End Function

    Public Shared Function DecodeString(ByVal bytes As Byte(), ByVal codePage As Integer) As String
        Dim textEncoding As Encoding
        Dim chars() As Char
        textEncoding = Encoding.GetEncoding(codePage)
        ' Sizes the array to the exact decoded count. An unsupported code page throws from
        ' GetEncoding, and ConvertIt does not catch it.
        ReDim chars(textEncoding.GetCharCount(bytes) - 1)
        textEncoding.GetChars(bytes, 0, bytes.Length(), chars, 0)
        Return New String(chars)
    End Function

    ''' <summary>
    ''' Parses hex. Nothing, blank or unparsable text gives 0. Because callers pass at most two hex
    ''' digits, CByte cannot overflow.
    ''' </summary>
    Friend Shared Function ParseHex(ByVal text As String) As ULong
        If text Is Nothing Then
            Return 0UL
        End If
        text = text.Trim
        Try
            If text = String.Empty Then
                Return 0UL
            End If
            If text = "VDDIM_DEFAULT" Then
                Return 1UL
            End If
            Return ULong.Parse(text, NumberStyles.AllowHexSpecifier)
        Catch ex As Exception
            Return 0UL
        End Try
    End Function

    ''' <summary>
    ''' text must not be Nothing, because Trim runs before the Try. Blank or non-decimal text
    ''' returns defaultValue.
    ''' </summary>
    Friend Shared Function ParseInt(ByVal text As String, ByVal defaultValue As Integer) As Integer
        text = text.Trim
        Try
            If text = String.Empty Then
                Return defaultValue
            End If
            Return Convert.ToInt32(text)
        Catch ex As Exception
            Return defaultValue
        End Try
    End Function

#End Region

End Class

End Namespace
