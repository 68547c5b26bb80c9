' RebarChange.InputTextDecideClass: checks of what the user types into a size or
' offset box. Written from its callers (013 StreerLampChangeMainForm, 069 FloorDataClass and the conversion forms),
' with the member they call; NumberMatch is the whole-number form of FloatNumberMatch, whose copy stands in 036
' RoadCommonClass, with the same arguments and messages.
Imports System.Text.RegularExpressions

Namespace Global.RebarChange
    Partial Public Class InputTextDecideClass
        ''' <summary>
        ''' True when text is a whole number: no sign unless minus, not "0" unless zero, no leading zero, and at most
        ''' MaxLen digits (999: no limit). Otherwise says why in a message box and returns False.
        ''' </summary>
        Public Shared Function NumberMatch(text As String, Optional MaxLen As Integer = 999, Optional minus As Boolean = True, Optional zero As Boolean = False) As Boolean
            If String.IsNullOrEmpty(text) OrElse Not Regex.IsMatch(text, "^-?[0-9]+$") Then
                MsgBox("输入的数据不是整数，设置为默认值", MsgBoxStyle.Information, "错误信息")
                Return False
            End If
            If minus = False AndAlso text.StartsWith("-") Then
                MsgBox("请输入大于0的整数，设置为默认值", MsgBoxStyle.Information, "错误信息")
                Return False
            End If
            Dim digits As String = text.TrimStart("-"c)
            If (zero = False AndAlso digits = "0") OrElse (digits.Length > 1 AndAlso digits.StartsWith("0")) OrElse text = "-0" Then
                MsgBox("请输入大于0的整数，设置为默认值", MsgBoxStyle.Information, "错误信息")
                Return False
            End If
            If MaxLen <> 999 AndAlso digits.Length > MaxLen Then
                Dim maxValue As String = New String("9"c, MaxLen)
                If Not minus Then
                    MsgBox("请输入1～" & maxValue & "范围的整数，设置为默认值", MsgBoxStyle.Information, "错误信息")
                Else
                    MsgBox("请输入-" & maxValue & "～" & maxValue & "范围的整数，设置为默认值", MsgBoxStyle.Information, "错误信息")
                End If
                Return False
            End If
            Return True
        End Function
    End Class
End Namespace
