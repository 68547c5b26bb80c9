' RebarChange.InputTextDecideClass.FloatNumberMatch: the check of a number box on leaving it that 069 CADIntoLibIxreVik's
' wall conversion (WallSetForm) calls, written from that caller with the rules of the same check that 036's
' RoadCommonClass.FloatNumberMatch holds (036 stands above this library, so it can't be called from here).
Imports System.Text.RegularExpressions

Namespace Global.RebarChange
    Partial Public Class InputTextDecideClass
        ''' <summary>
        ''' Whether the text is a number: not empty, no "+", no leading 0 before a whole number, 0 itself only with zero,
        ''' a "-" only with minus, no "." at either end, and at most MaxLen digits (999: no limit). Says why when not.
        ''' </summary>
        Public Shared Function FloatNumberMatch(text As String, Optional MaxLen As Integer = 999, Optional minus As Boolean = True, Optional zero As Boolean = False) As Boolean
            If String.IsNullOrEmpty(text) OrElse Not IsNumeric(text) OrElse text.Contains("+") OrElse (Not minus AndAlso text.Contains("-")) OrElse
               (text.Contains(".") AndAlso (text.First() = "."c OrElse text.Last() = "."c)) Then
                MsgBox("输入的数据不是数值，设置为默认值", MsgBoxStyle.Information, "错误信息")
                Return False
            End If
            If (Not zero AndAlso text = "0") OrElse (text.Length > 1 AndAlso text.First() = "0"c AndAlso Not text.Contains(".")) Then
                MsgBox("请输入大于0的数值，设置为默认值", MsgBoxStyle.Information, "错误信息")
                Return False
            End If
            If MaxLen <> 999 AndAlso Regex.Replace(text, "[^0-9]+", "").Length > MaxLen Then
                MsgBox("输入的数据位数超过" & MaxLen & "位，设置为默认值", MsgBoxStyle.Information, "错误信息")
                Return False
            End If
            Return True
        End Function
    End Class
End Namespace
