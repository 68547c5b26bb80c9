' Reads a text file of key-value lines into a VB Collection, using its own line reader on a shared
' StreamReader. ReadAreaConfig opens the reader and pulls lines through ReadLine until the end of
' the file. The Finally block closes the reader on every exit, including the early Exit Sub.
Imports System.IO
Imports System.Windows.Forms
Imports System.Text

Public Class ReadFileClass
    Private Shared sr As StreamReader

    Public Shared Sub ReadAreaConfig(path As String, ByRef col As Microsoft.VisualBasic.Collection)
        sr = New StreamReader(path, Encoding.Default)
        Try
        col = New Microsoft.VisualBasic.Collection
        Do
            Dim textline As String = ReadLine()
            ' An empty line stops reading just as the end of the file does, so any lines after a
            ' blank line are not loaded.
            If textline = "" OrElse textline Is Nothing Then
                Exit Sub
            End If
            ' Splits on the full-width colon, so "A：B" stores "B" under key "A". A line with no
            ' colon is skipped, and any text after a second colon is ignored.
            Dim result As String() = textline.Split("："c)
            If result.Length < 2 Then
                Continue Do
            Else
                ' When a key repeats, the first occurrence is kept.
                If col.Contains(result(0)) Then
                    Continue Do
                End If
                col.Add(result(1), result(0), Nothing, Nothing)
            End If
        Loop
        Finally
            sr.Close()
        End Try
    End Sub

    Private Shared Function ReadLine() As String
        Dim builder As New StringBuilder()
        While True
            Dim currentCharacter As Integer = sr.Read()
            If currentCharacter = -1 Then
                ' A last line with no line terminator is still returned; Nothing means there is
                ' nothing left to read.
                If builder.Length > 0 Then
                    Return builder.ToString()
                Else
                    Return Nothing
                End If
            ElseIf currentCharacter = Asc(vbCr) OrElse currentCharacter = Asc(vbLf) Then
                If currentCharacter = Asc(vbCr) AndAlso sr.Peek() = Asc(vbLf) Then
                    sr.Read()
                End If
                Return builder.ToString()
            Else
                builder.Append(ChrW(currentCharacter))
            End If
        End While
        Return Nothing
    End Function

End Class
