Namespace My.Resources
    ''' <summary>
    ''' The pictures the check-items window (SelectFun) reads through My.Resources.Resources: the three check states of
    ''' its tree. The art itself is missing from the tree, so each is a blank placeholder image (embedded from
    ''' Resources\).
    ''' </summary>
    Friend Module Resources
        Friend ReadOnly Property CheckChecked As System.Drawing.Bitmap
            Get
                Return Picture()
            End Get
        End Property
        Friend ReadOnly Property CheckUnchecked As System.Drawing.Bitmap
            Get
                Return Picture()
            End Get
        End Property
        Friend ReadOnly Property CheckIndeterminate As System.Drawing.Bitmap
            Get
                Return Picture()
            End Get
        End Property
        Private Function Picture() As System.Drawing.Bitmap
            ' a copy, so that the picture does not need the stream once it is closed
            Using stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("CheckRvt.placeholder.png"),
                  image As New System.Drawing.Bitmap(stream)
                Return New System.Drawing.Bitmap(image)
            End Using
        End Function
    End Module
End Namespace
