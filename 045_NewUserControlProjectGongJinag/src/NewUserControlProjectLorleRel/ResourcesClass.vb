' Converts a GDI+ bitmap into a frozen WPF BitmapImage. It does this by encoding the bitmap into
' memory in its original format and then decoding it back.
Imports System.IO
Imports System.Windows.Media.Imaging

Namespace NewUserControlProjectLorleRel
	Public Class ResourcesClass

		''' <summary>
		''' 将System.Drawing.Bitmap转换为System.Windows.Media.Imaging.BitmapImage。
		''' </summary>
		Public Shared Function BitmapToBitmapImage(bitmap As System.Drawing.Bitmap) As BitmapImage
			Dim bitmapImage As BitmapImage = New BitmapImage()
			Dim memoryStream As MemoryStream = New MemoryStream()
			bitmap.Save(memoryStream, bitmap.RawFormat)
			' Rewind after Save so that the decoder reads the image from its first byte.
			memoryStream.Position = 0
			bitmapImage.BeginInit()
			bitmapImage.StreamSource = memoryStream
			bitmapImage.CacheOption = BitmapCacheOption.OnLoad
			bitmapImage.EndInit()
			bitmapImage.Freeze()
			Return bitmapImage
		End Function

	End Class
End Namespace
