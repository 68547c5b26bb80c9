' Adds a lazy line splitter to the form and declares two plain string holders, one with four
' fields and one pairing a class name with rule text.
Option Strict Off
Option Explicit On
Imports System.IO

Partial Public Class ApplyBillRuleFrm
    Inherits System.Windows.Forms.Form

    Private Iterator Function SplitToLines(ByVal input As String) As IEnumerable(Of String)
        If input Is Nothing Then
            ' Null input gives an empty sequence instead of throwing.
            Return
        End If
        Using reader As New StringReader(input)
            Dim line As String
            Do
                ' ReadLine splits on CR, LF or CRLF, so "a\r\nb" yields "a" then "b".
                line = reader.ReadLine()
                If line Is Nothing Then
                    Exit Do
                End If
                Yield line
            Loop
        End Using
    End Function

End Class

Friend Class keyCalcItem
    ''' <summary>
    ''' Fields start as "" rather than Nothing.
    ''' </summary>
    Public elementSort As String = ""
    Public Billkey As String = ""
    Public unit As String = ""
    Public calcItem As String = ""
End Class

Friend Class RuleData
    Public ClassName As String = ""
    Public RuleText As String = ""
End Class
