Namespace My.Resources
    ''' <summary>
    ''' The pictures the forms read through My.Resources. The art itself is missing from the tree, so
    ''' each is a blank placeholder image (embedded from Resources\).
    ''' </summary>
    Friend Module Resources
        ''' <summary>tipDlg's background</summary>
        Friend ReadOnly Property 提示副本 As System.Drawing.Bitmap
            Get
                Return Picture("LockClass.提示副本.png")
            End Get
        End Property

        Private Function Picture(ByVal name As String) As System.Drawing.Bitmap
            ' a copy, so that the picture does not need the stream once it is closed
            Using stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(name),
                  image As New System.Drawing.Bitmap(stream)
                Return New System.Drawing.Bitmap(image)
            End Using
        End Function
    End Module
End Namespace
