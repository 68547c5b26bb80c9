' ProjectXmlAndImge.docConfigLib: reads the program's XML configuration files. Written from its callers.
' The original kept these files encrypted and decrypted them here; no decryption or encryption is written.
' The configuration files this project ships are plain XML: loadXml and loadNewXml read a file as it is and
' give back Nothing for a file that is missing or isn't plain XML (an encrypted one), which every caller
' takes as "no file". EncryptionXml and DecryptXml leave the file as it is. TagNodeName and ColumnName, the
' tag and attribute names the library held for the report list, give back no text (their text is absent).
Imports System.IO
Imports System.Xml

Public Class docConfigLib
    Public Shared ReadOnly Property TagNodeName As String = String.Empty
    Public Shared ReadOnly Property ColumnName As String = String.Empty

    Public Function loadXml(ByVal path As String) As XmlDocument
        If Not File.Exists(path) Then Return Nothing
        Dim doc As New XmlDocument()
        Try
            Using stream As New FileStream(path, FileMode.Open, FileAccess.Read)
                doc.Load(stream)
            End Using
        Catch ex As XmlException
            Return Nothing
        End Try
        Return doc
    End Function

    Public Function loadNewXml(ByVal path As String) As XmlDocument
        Return loadXml(path)
    End Function

    ' The file stays plain.
    Public Sub EncryptionXml(ByVal path As String)
    End Sub

    ' The file stays as it is: an encrypted file stays unread.
    Public Sub DecryptXml(ByVal path As String)
    End Sub
End Class
