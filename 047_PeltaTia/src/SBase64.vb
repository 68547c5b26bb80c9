Imports System.Text

''' <summary>
''' Base64 of a text (its UTF-8 bytes), as CommonClass.EncryptByString/DecryptByString wrap the
''' 3DES text of DEncrypt. Written from CommonClass's calls; the first commit lacks the class.
''' </summary>
Public NotInheritable Class SBase64
    Public Shared Function EncodingForString(ByVal str As String) As String
        Return Convert.ToBase64String(Encoding.UTF8.GetBytes(str))
    End Function

    Public Shared Function DecodingForString(ByVal str As String) As String
        Return Encoding.UTF8.GetString(Convert.FromBase64String(str))
    End Function
End Class
