' RebarChange.RegexFM, which 069 CADIntoLibIxreVik (CADChangeBase and the conversions that read CAD texts, the key filters of
' its forms) and 015 call and the tree lacks; written from those callers. Replaced gives the rebar-grade and diameter symbols
' that CAD fonts draw as single characters the %%13x codes that the conversions compare (as 069's cable-tray and duct forms
' do in their own copies).
Imports System.Text.RegularExpressions
Imports CadLib

Namespace Global.RebarChange
    Public Class RegexFM
        ''' <summary>The symbol characters of a CAD text turned into %%-codes, the result trimmed.</summary>
        Public Shared Sub Replaced(ByRef str As String)
            If str Is Nothing Then Return
            str = str.Replace("\U+0084", "%%132")
            str = str.Replace(ChrW(&HE532), "%%132")
            str = str.Replace(ChrW(&HE533), "%%133")
            str = str.Replace(ChrW(&HE530), "%%132")
            str = str.Replace(ChrW(&H84), "%%132")
            str = str.Replace(ChrW(&H99), "%%132")
            str = str.Replace(ChrW(&H82), "%%130")
            str = str.Replace(ChrW(&H85), "%%133")
            str = str.Trim()
        End Sub

        ''' <summary>The text of the block converted in place.</summary>
        Public Shared Sub Replaced(ByRef text As TextObjectBlock)
            If text Is Nothing Then Return
            Replaced(text.TextStr)
        End Sub

        ''' <summary>Whether the pattern matches somewhere in the input.</summary>
        Public Shared Function IsMatch(ByVal input As String, ByVal pattern As String, Optional ByVal options As RegexOptions = RegexOptions.None) As Boolean
            Return Regex.IsMatch(If(input, ""), pattern, options)
        End Function
    End Class
End Namespace
