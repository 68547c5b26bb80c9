' ProjectXmlAndImge.DecryptClass: the pictures of the program's forms. Written from its callers.
' The original kept these pictures encrypted and decrypted them here. No decoding is written: Decrypt_Img
' gives back a blank placeholder picture (missing art, as CONVENTIONS.md has it, so an image list that
' takes it still fills); DecryptImg and Decrypt_emf decode nothing and give back Nothing, so a picture box
' stays empty (callers that go on to use the picture fail there). BitmapToBitmapImage decrypts nothing either: it reads the
' ribbon's icon file as it is (a plain PNG) into the WPF image the ribbon takes, or gives back Nothing.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Windows.Media.Imaging

Public Class DecryptClass
    Public Shared Function Decrypt_Img(ByVal path As String) As Image
        Return New Bitmap(16, 16)
    End Function

    Public Shared Function DecryptImg(ByVal path As String) As Image
        Return Nothing
    End Function

    Public Shared Function Decrypt_emf(ByVal path As String) As Metafile
        Return Nothing
    End Function

    Public Shared Function BitmapToBitmapImage(ByVal path As String) As BitmapImage
        If Not File.Exists(path) Then Return Nothing
        Dim img As New BitmapImage()
        img.BeginInit()
        img.CacheOption = BitmapCacheOption.OnLoad
        img.StreamSource = New MemoryStream(File.ReadAllBytes(path))
        img.EndInit()
        Return img
    End Function
End Class
