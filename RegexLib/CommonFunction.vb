' RegexLib.CommonFunction: the check of a beam's span rebar entries (平法), called with the entry's property name
' (019 NewPFBGCalss, 031 GirderBandedGridViewWpf, ReabrInformationImportClass); written from those callers.
Public Class CommonFunction

    ''' <summary>
    ''' Checks a beam rebar entry against the rule of its property: top and bottom bars (Leftsteel, Centersteel,
    ''' Rightsteel, Bottomsteel, 上通筋长度, 下通筋长度, 悬臂上通筋长度) as longitudinal bars with an optional row split
    ''' ("6C25 4/2"), side bars (Sidesteel, 侧面筋长度) as G/N bars, tie bars (Tiepiece, 拉筋), stirrups (Hooppj, 箍筋),
    ''' and the dense-zone length (Leftencryptlentgh) as a number. A property with no rule passes. With showMsg the
    ''' rule's message is shown when the entry fails.
    ''' </summary>
    Public Shared Function NewVerifyGirderSteel(ByVal value As String, ByVal key As String, ByVal showMsg As Boolean) As Boolean
        Dim ruleName As String = Nothing
        Select Case key
            Case "Leftsteel", "Centersteel", "Rightsteel", "Bottomsteel", "上通筋长度", "下通筋长度", "悬臂上通筋长度"
                ruleName = "梁纵筋"
            Case "Sidesteel", "侧面筋长度"
                ruleName = "腰筋"
            Case "Tiepiece", "拉筋"
                ruleName = "拉筋"
            Case "Hooppj", "箍筋"
                ruleName = "箍筋"
            Case "Leftencryptlentgh", "Rightencryptlentgh"
                ruleName = "IsNotNegativeNum"
        End Select
        If ruleName Is Nothing Then Return True
        Dim errMsg As String = ""
        If RegexClass.Verify(ruleName, If(value, "").Trim, errMsg) Then Return True
        If showMsg Then MsgBox(errMsg, MsgBoxStyle.OkOnly, "提示")
        Return False
    End Function

End Class
