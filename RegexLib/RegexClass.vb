' RegexLib.RegexClass: the checks that the settings pages and rebar forms run on what the user types, and the parsers
' of rebar notation (count, grade letter, diameter, spacing); written from their callers (009, 019, 026, 027, 028, 031,
' 069). Grades are letters, as the callers type them for the bar symbols (019 turns Φ into C): A … F, with E for the
' seismic grades (CE). The rule files that a project's settings keep under the system folder are not in the tree, so a
' setting checked by its own rule (the four-argument Verify) has none here and passes.
Imports System.Text.RegularExpressions

Public Class RegexClass

    ''' <summary>正整数: a whole number from 1 up.</summary>
    Public Const RegZZS As String = "^[1-9]\d*$"
    ''' <summary>浮数: a number of 0 or more, with or without decimals.</summary>
    Public Const RegFuShu As String = "^\d+(\.\d+)?$"

    ''' <summary>The system folder that Init was given.</summary>
    Public Shared SysPath As String = ""

    Private Const Grade As String = "[A-F]E?"
    Private Const Bar As String = "\d+" & Grade & "\d+"

    Private Class Rule
        Public ReadOnly Pattern As String
        Public ReadOnly Message As String
        Public Sub New(ByVal pattern As String, ByVal message As String)
            Me.Pattern = pattern
            Me.Message = message
        End Sub
    End Class

    ''' <summary>The named rules that callers check by name.</summary>
    Private Shared ReadOnly Rules As New Dictionary(Of String, Rule) From {
        {"正整数", New Rule(RegZZS, "请输入正整数！")},
        {"PositiveInteger", New Rule(RegZZS, "请输入正整数！")},
        {"IsPositiveNum", New Rule("^(?=.*[1-9])\d+(\.\d+)?$", "请输入正数！")},
        {"IsNotNegativeNum", New Rule(RegFuShu, "请输入非负数！")},
        {"IsBD_Len", New Rule(RegFuShu, "请输入长度！")},
        {"角筋1", New Rule("^" & Bar & "(\+" & Bar & ")*$", "请输入根数、级别和直径，如4C25，可用+连接。")},
        {"上部通长筋", New Rule("^" & Bar & "(\+(" & Bar & "|\(" & Bar & "\)))*$", "请输入如2C25或2C25+(2C12)的格式。")},
        {"下部通长筋", New Rule("^" & Bar & "(\+" & Bar & ")*$", "请输入如4C25或2C25+2C22的格式。")},
        {"梁纵筋", New Rule("^" & Bar & "(\+(" & Bar & "|\(" & Bar & "\)))*(\s+\d+(\+\d+)?(/\d+(\+\d+)?)+)?$", "请输入如6C25 4/2或2C25+(2C12)的格式。")},
        {"腰筋", New Rule("^[GN]" & Bar & "$", "请输入如G4C12或N4C12的格式。")},
        {"箍筋", New Rule("^(\d+)?" & Grade & "\d+@\d+(/\d+)?(\(\d+\))?$", "请输入如A8@100/200(2)的格式。")},
        {"核心区箍筋", New Rule("^(\d+)?" & Grade & "\d+@\d+(/\d+)?(\(\d+\))?$", "请输入如A10@100(4)的格式。")},
        {"拉筋", New Rule("^" & Grade & "\d+(@\d+(\*\d+)?)?$", "请输入如A6@400*400的格式。")},
        {"上部受力筋", New Rule("^" & Grade & "\d+@\d+$", "请输入如C10@150的格式。")}
    }

    ''' <summary>A key that holds none of these is a rule's name, not a pattern.</summary>
    Private Shared ReadOnly PatternChars As Char() = "^$[]()\*+?{}|.@/".ToCharArray

    ''' <summary>
    ''' Checks a value against a named rule, or against the key itself when the key is a pattern. A name with no rule
    ''' checks nothing. When the value fails, errMsg gets the rule's message.
    ''' </summary>
    Public Shared Function Verify(ByVal key As String, ByVal value As String, Optional ByRef errMsg As String = "") As Boolean
        If value Is Nothing Then value = ""
        Dim rule As Rule = Nothing
        If Not Rules.TryGetValue(If(key, ""), rule) Then
            If key Is Nothing OrElse key.IndexOfAny(PatternChars) < 0 Then Return True
            rule = New Rule(key, "输入格式不正确！")
        End If
        If Regex.IsMatch(value, rule.Pattern, RegexOptions.IgnoreCase) Then Return True
        errMsg = rule.Message
        Return False
    End Function

    ''' <summary>
    ''' Checks a setting's value by the rule kept for it under the system folder (ruleFolder, e.g. the rebar code and
    ''' the member class, and the setting's key). Those rules are not in the tree, so every value passes unchanged.
    ''' </summary>
    Public Shared Function Verify(ByVal ruleFolder As String, ByVal key As String, ByRef value As String, ByRef errMsg As String) As Boolean
        errMsg = ""
        Return True
    End Function

    ''' <summary>A plain pattern check; tips gets a message when the value fails.</summary>
    Public Shared Function VerifyOrdinary(ByVal pattern As String, ByVal value As String, Optional ByRef tips As String = "") As Boolean
        If Regex.IsMatch(If(value, ""), pattern) Then Return True
        If String.IsNullOrEmpty(tips) Then tips = "输入格式不正确！"
        Return False
    End Function

    ''' <summary>Checks a value against a named rule or a pattern.</summary>
    Public Shared Function CheckValue(ByVal patternOrName As String, ByVal value As String) As Boolean
        If value Is Nothing Then Return False
        Dim rule As Rule = Nothing
        If Rules.TryGetValue(patternOrName, rule) Then Return Regex.IsMatch(value, rule.Pattern, RegexOptions.IgnoreCase)
        Return Regex.IsMatch(value, patternOrName)
    End Function

    ''' <summary>
    ''' Checks a typed value by a setting's check as the configuration gives it: hint is a rule's name or a pattern, and
    ''' method, when it reads as a range "min-max", bounds the number. Without hint the value must be a positive whole
    ''' number. flag (the mark written before or after the value), the member class and the setting's key name the
    ''' setting and change nothing in the check.
    ''' </summary>
    Public Shared Function VerifyInput(ByVal value As String, Optional ByVal hint As String = "", Optional ByVal method As String = "",
                                       Optional ByVal flag As String = "", Optional ByVal className As String = "", Optional ByVal key As String = "") As Boolean
        If value Is Nothing Then Return False
        If String.IsNullOrEmpty(hint) Then
            If Not Regex.IsMatch(value, RegZZS) Then Return False
        ElseIf Not Verify(hint, value) Then
            Return False
        End If
        Dim range As Match = Regex.Match(If(method, ""), "^\s*(-?\d+(\.\d+)?)\s*-\s*(-?\d+(\.\d+)?)\s*$")
        If range.Success Then
            Dim number As Double
            If Not Double.TryParse(value, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, number) Then Return False
            If number < CDbl(Val(range.Groups(1).Value)) OrElse number > CDbl(Val(range.Groups(3).Value)) Then Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Checks a node setting whose check is "hint&amp;method&amp;explain&amp;flag" (the node configuration's
    ''' attributes); prompt gets the explanation when the value fails.
    ''' </summary>
    Public Shared Function NodeVerify(ByVal value As String, ByVal condition As String, ByVal className As String, ByVal attName As String, ByRef prompt As String) As Boolean
        Dim parts As String() = If(condition, "").Split("&"c)
        Dim hint As String = If(parts.Length > 0, parts(0), "")
        Dim method As String = If(parts.Length > 1, parts(1), "")
        Dim explain As String = If(parts.Length > 2, parts(2), "")
        Dim flag As String = If(parts.Length > 3, parts(3), "")
        If VerifyInput(value, hint, method, flag, className, attName) Then Return True
        prompt = GetTheCorrectPromptValue(explain)
        Return False
    End Function

    ''' <summary>The message shown for a failed check: the setting's explanation, or a general one when it has none.</summary>
    Public Shared Function GetTheCorrectPromptValue(ByVal explain As String) As String
        If String.IsNullOrWhiteSpace(explain) Then Return "输入的值不符合要求！"
        Return explain.Trim
    End Function

    ''' <summary>
    ''' Reads a bar entry such as "4C25" or "4C25+8C22": GS the number of bars (the sum of the terms), DJ the grade and
    ''' ZJ the diameter of the first term. An empty entry gives an empty dictionary; GS is left out when no term gives a
    ''' count.
    ''' </summary>
    Public Shared Function GetRebarParam(ByVal value As String) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)
        If String.IsNullOrWhiteSpace(value) Then Return result
        Dim count As Integer = 0
        Dim hasCount As Boolean = False
        Dim dj As String = Nothing
        Dim zj As String = Nothing
        For Each term As String In value.Trim.ToUpper.Split("+"c)
            Dim m As Match = Regex.Match(term.Trim.Trim("("c, ")"c), "^(\d+)?(" & Grade & ")?(\d+)?")
            If m.Groups(1).Success AndAlso Not m.Groups(2).Success AndAlso Not m.Groups(3).Success Then
                count += CInt(m.Groups(1).Value)
                hasCount = True
                Continue For
            End If
            If m.Groups(1).Success Then
                count += CInt(m.Groups(1).Value)
                hasCount = True
            End If
            If dj Is Nothing AndAlso m.Groups(2).Success Then dj = m.Groups(2).Value
            If zj Is Nothing AndAlso m.Groups(3).Success Then zj = m.Groups(3).Value
        Next
        If hasCount Then result.Add("GS", count.ToString)
        result.Add("DJ", If(dj, ""))
        result.Add("ZJ", If(zj, ""))
        Return result
    End Function

    ''' <summary>
    ''' Reads a beam's hanger or added bar entry: "2C18" gives 根数 (and DJ, ZJ); a hook entry "10*12" gives the hole
    ''' size Gjkj and the slot count Cksl, and "10" the hole size alone.
    ''' </summary>
    Public Shared Function GetGirderDjParam(ByVal value As String) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)
        Dim text As String = If(value, "").Trim.ToUpper
        Dim m As Match = Regex.Match(text, "^(\d+)(\*(\d+))?$")
        If m.Success Then
            result.Add("Gjkj", m.Groups(1).Value)
            If m.Groups(3).Success Then result.Add("Cksl", m.Groups(3).Value)
            Return result
        End If
        m = Regex.Match(text, "^(\d+)(" & Grade & ")(\d+)$")
        If m.Success Then
            result.Add("根数", m.Groups(1).Value)
            result.Add("DJ", m.Groups(2).Value)
            result.Add("ZJ", m.Groups(3).Value)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Reads a bar entry with its count in front and its spacing after @, such as "4C25@200": GS, DJ, ZJ and JM (the
    ''' spacing), each present when the entry gives it.
    ''' </summary>
    Public Shared Function JXCJRebarParam(ByVal value As String) As Collection
        Dim result As New Collection
        Dim m As Match = Regex.Match(If(value, "").Trim.ToUpper, "^(\d+)?(" & Grade & ")?(\d+)?(@(\d+))?")
        If m.Groups(1).Success Then result.Add(m.Groups(1).Value, "GS")
        If m.Groups(2).Success Then result.Add(m.Groups(2).Value, "DJ")
        If m.Groups(3).Success Then result.Add(m.Groups(3).Value, "ZJ")
        If m.Groups(5).Success Then result.Add(m.Groups(5).Value, "JM")
        Return result
    End Function

    ''' <summary>
    ''' Reads a tie bar entry such as "A6@600*600": LB the grade, ZJ the diameter, JM and FJM the spacings across and
    ''' along (each present when given).
    ''' </summary>
    Public Shared Function QLJJRebarParam(ByVal value As String) As Collection
        Dim result As New Collection
        Dim m As Match = Regex.Match(If(value, "").Trim.ToUpper, "^(" & Grade & ")(\d+)(@(\d+)(\*(\d+))?)?$")
        If Not m.Success Then Return result
        result.Add(m.Groups(1).Value, "LB")
        result.Add(m.Groups(2).Value, "ZJ")
        If m.Groups(4).Success Then result.Add(m.Groups(4).Value, "JM")
        If m.Groups(6).Success Then result.Add(m.Groups(6).Value, "FJM")
        Return result
    End Function

End Class
