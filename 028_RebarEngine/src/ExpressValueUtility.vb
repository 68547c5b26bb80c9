' RebarEngine.ExpressValueUtility: text helpers for the settings files' values; absent from the tree, written from
' its callers (026's settings pages), with only the members they call.

Public Class ExpressValueUtility
    ''' <summary>
    ''' The Describe text of a settings file as a label shows it: a line break is written "\n" in the attribute
    ''' (an attribute keeps no real line break), and is given back as a line break.
    ''' </summary>
    Public Shared Function StringWrap(ByVal text As String) As String
        If text Is Nothing Then Return ""
        Return text.Replace("\r\n", vbCrLf).Replace("\n", vbCrLf)
    End Function

    ''' <summary>
    ''' A value written in brackets, "(30)" or "（30）", as its content "30", so it reads as a number; a value that isn't
    ''' wholly in one pair of brackets stays as it is.
    ''' </summary>
    Public Shared Sub RemoveValueParentheses(ByRef value As String)
        If value Is Nothing Then Return
        Dim v As String = value.Trim().Replace("（", "(").Replace("）", ")")
        If v.Length >= 2 AndAlso v.StartsWith("(") AndAlso v.EndsWith(")") AndAlso v.IndexOf(")"c) = v.Length - 1 Then
            value = v.Substring(1, v.Length - 2)
        End If
    End Sub
End Class
