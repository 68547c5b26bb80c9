' Loads "key：value" lines from a text file into a Collection keyed by the part before the
' full-width colon. ReadAreaConfig opens the shared StreamReader, pulls lines through ReadLine and
' closes the reader in Finally.
Imports System.IO

Public Class ReadFileClass
    Private Shared sr As StreamReader

    Public Shared Sub ReadAreaConfig(ByVal path As String, ByRef col As Collection)
        sr = New StreamReader(path, System.Text.Encoding.Default)
        Try
        col = New Collection
        Do
            Dim strLine As String = ReadLine()
            If strLine = "" Then Exit Do
            If strLine Is Nothing Then Exit Do
            Dim strings() As String = strLine.Split("：")
            If strings.Length < 2 Then Continue Do
            ' A repeated key keeps its first value, since Add would throw on a duplicate key.
            If col.Contains(strings(0)) Then Continue Do
            col.Add(strings(1), strings(0))
        Loop
        Finally
            sr.Close()
        End Try
    End Sub

    Private Shared Function ReadLine() As String
        Dim strBuilder As New System.Text.StringBuilder
        Do
            Dim i As Integer = sr.Read()
            Select Case i
                Case -1 ' End of stream.
                    If strBuilder.Length > 0 Then Return strBuilder.ToString()
                    Return Nothing

                Case 10, 13
                    ' Consumes the LF of a CR LF pair so Windows files don't yield an empty line,
                    ' which would end ReadAreaConfig early.
                    If i = 13 AndAlso sr.Peek() = 10 Then sr.Read()
                    Return strBuilder.ToString()

                Case Else ' Add character to StringBuilder.
                    strBuilder.Append(ChrW(i))
            End Select
        Loop
    End Function
End Class
