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
    Public Shared Function ConvertIt(ByVal text1 As String, ByVal flag1 As Boolean, ByVal flag2 As Boolean) As String

        Dim char1 As Char
        Dim text2 As String = String.Empty
        Dim text3 As String = text1
        Dim boolean1 As Boolean = False
        char1 = Chr(0)
        While True
            Dim num4 As Integer = text3.IndexOf("\U+")
            Dim num2 As Integer = text3.IndexOf("\M+")
            Dim num5 As Integer = -1
            Dim num3 As Integer = 0
            ' num5 stays -1, so this branch never runs. Whichever of \U+ and \M+ comes first is
            ' decoded next.
            If num5 > -1 AndAlso (num5 < num4 AndAlso num4 > -1 OrElse num4 = -1) AndAlso (num5 < num2 AndAlso num2 > -1 OrElse num2 = -1) Then
                num4 = num5
            ElseIf num4 <> -1 OrElse num2 <> -1 Then
                num3 = 5
                If num2 > -1 AndAlso (num2 < num4 AndAlso num4 > -1 OrElse num4 = -1) Then
                    num4 = num2
                    num3 = 6
                End If
            End If
            ' Stops when no escape is left or the nearest one is cut short by the end of the text.
            ' A \U+ escape needs num4 + 7 <= Length, so "\U+0041" at index 0 (length 7) is
            ' decoded.
            If num4 = -1 OrElse num4 >= text3.Length - (2 + num3 - 1) Then
                If boolean1 Then
                    text2 = text2 & text3
                End If
                Exit While
            End If
            If num3 > 0 Then
                Dim num7 As Integer
                If num3 = 6 Then
                    ' For \M+ the single digit right after the plus sign picks the code page. A
                    ' blank or non-numeric digit gives 0.
                    num7 = CInt(XTrim(text3.Substring(num4 + num3 - 3, 1), 0))
                Else
                    num7 = 0
                End If
                ' The escape length after the backslash and letter (5 for \U+, 6 for \M+) locates
                ' the two hex byte pairs. "\U+4E2D" gives 0x4E and 0x2D, which N1 joins into code
                ' unit 0x4E2D.
                char1 = CChar(N1(CByte(Trim2(text3.Substring(num4 + num3 - 2, 2))), CByte(Trim2(text3.Substring(num4 + num3, 2))), num7, num3 <> 6, flag1, flag2))
            Else
                Dim num6 As Integer
                Dim num10 As Integer = text3.Length - num4 - 2
                Dim num9, num8 As Integer
                Dim text4 As String
                If num10 < 3 Then
                    text4 = text3.Substring(num4 + 2, num10)
                Else
                    text4 = text3.Substring(num4 + 2, 3)
                End If
                num8 = text4.Length
                Dim num11 As Integer = 1
                For num9 = num11 To num8 - 1
                    If text4.Chars(num9) < "0"c OrElse text4.Chars(num9) > "9"c Then
                        text4 = text4 & "" & Chr(0)
                        Exit For
                    End If
                Next
                If text4.Length = 3 Then
                    num6 = CInt(XTrim(text4, Asc("?")))
                Else
                    num6 = CInt(Asc("?"))
                End If
                num3 = Convert.ToInt32(num6 > 0) + Convert.ToInt32(num6 > 9) + Convert.ToInt32(num6 > 99)
                If text4.Length <= 2 OrElse (num3 <> 0 AndAlso text4 <> String.Empty AndAlso text4.Chars(1) <> Chr(0)) Then
                    char1 = Convert.ToChar(num6)
                Else
                    text2 = text2 & text3.Substring(0, num4 - 1)
                    Dim num12 As Integer = num4 + 2
                    text3 = text3.Substring(num12, text3.Length - num12)
                    boolean1 = True
                    Continue While
                End If
            End If
            ' Keeps the text before the escape, adds the decoded character, and drops the whole
            ' escape of 2 + num3 characters.
            text2 = text2 & text3.Substring(0, num4) & char1
            Dim num13 As Integer = num4 + 2 + num3
            If text3.Length - num13 < 0 Then
                Exit While
            End If
            text3 = text3.Substring(num13, text3.Length - num13)
            boolean1 = True
        End While
        ' A result that is empty or only whitespace returns the original text, so input without
        ' escapes comes back unchanged.
        If text2.Trim = String.Empty Then
            ConvertIt = text1
        Else
            ConvertIt = text2
        End If

    End Function

    Friend Shared Function N1(ByVal num1 As Byte, ByVal num2 As Byte, ByVal num3 As Integer, ByVal flag1 As Boolean, ByVal flag2 As Boolean, ByVal flag3 As Boolean) As Char
        ' Unicode escapes are always joined directly. \M+ escapes go through a code page when
        ' ConvertIt's flag1 is True or its flag2 is False.
        If Not (flag1 OrElse Not (flag2 OrElse Not flag3)) Then
            Return N2(num1, num2, num3)
        End If
        Return Convert.ToChar((CInt(num1) << 8) Or CInt(num2))
    End Function

    ''' <summary>
    ''' Code page digits outside 1, 2, 3 and 5 use 0, which Encoding.GetEncoding maps to the system
    ''' default code page. If nothing decodes, ChrW(0) is returned.
    ''' </summary>
    Friend Shared Function N2(ByVal num3 As Byte, ByVal num4 As Byte, ByVal num1 As Integer) As Char
        Dim charEncoding As Integer
        Select Case num1
            Case 1
                charEncoding = 932
            Case 2
                charEncoding = 950   '  Big 5
            Case 3
                charEncoding = 949
            Case 5
                charEncoding = 936
            Case Else
                charEncoding = 0
        End Select
        Dim text1 As String = N3(New Byte() {num3, num4}, charEncoding)
        If text1 <> String.Empty Then
            Return text1.Chars(0)
        Else
            Return ChrW(0)
        End If
    End Function

    Public Shared Function N3(ByVal buffer1 As Byte(), ByVal num1 As Integer) As String
        Dim textEncoding As Encoding
        Dim chars() As Char
        textEncoding = Encoding.GetEncoding(num1)
        ' Sizes the array to the exact decoded count. An unsupported code page throws from
        ' GetEncoding, and ConvertIt does not catch it.
        ReDim chars(textEncoding.GetCharCount(buffer1) - 1)
        textEncoding.GetChars(buffer1, 0, buffer1.Length(), chars, 0)
        Return New String(chars)
    End Function

    ''' <summary>
    ''' Parses hex. Nothing, blank or unparsable text gives 0. Because callers pass at most two hex
    ''' digits, CByte cannot overflow.
    ''' </summary>
    Friend Shared Function Trim2(ByVal text1 As String) As ULong
        If text1 Is Nothing Then
            Return 0UL
        End If
        text1 = text1.Trim
        Try
            If text1 = String.Empty Then
                Return 0UL
            End If
            If text1 = "VDDIM_DEFAULT" Then
                Return 1UL
            End If
            Return ULong.Parse(text1, NumberStyles.AllowHexSpecifier)
        Catch ex As Exception
            Return 0UL
        End Try
    End Function

    ''' <summary>
    ''' text1 must not be Nothing, because Trim runs before the Try. Blank or non-decimal text
    ''' returns num1.
    ''' </summary>
    Friend Shared Function XTrim(ByVal text1 As String, ByVal num1 As Integer) As Integer
        text1 = text1.Trim
        Try
            If text1 = String.Empty Then
                Return num1
            End If
            Return Convert.ToInt32(text1)
        Catch ex As Exception
            Return num1
        End Try
    End Function

#End Region

End Class

End Namespace
