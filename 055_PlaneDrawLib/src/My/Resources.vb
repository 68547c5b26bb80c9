Namespace My.Resources
    ''' <summary>
    ''' The pictures the forms read through My.Resources. The art itself is missing from the tree, so
    ''' each is a blank placeholder image (embedded from Resources\).
    ''' </summary>
    Friend Module Resources
        Friend ReadOnly Property 感叹号 As System.Drawing.Bitmap
            Get
                Return Picture("PlaneDrawLib.感叹号.png")
            End Get
        End Property

        Friend ReadOnly Property 重命名1 As System.Drawing.Bitmap
            Get
                Return Picture("PlaneDrawLib.重命名1.png")
            End Get
        End Property

        Friend ReadOnly Property 删_除 As System.Drawing.Bitmap
            Get
                Return Picture("PlaneDrawLib.删_除.png")
            End Get
        End Property

        Friend ReadOnly Property 添加 As System.Drawing.Bitmap
            Get
                Return Picture("PlaneDrawLib.添加.png")
            End Get
        End Property

        Friend ReadOnly Property 复制 As System.Drawing.Bitmap
            Get
                Return Picture("PlaneDrawLib.复制.png")
            End Get
        End Property

        Friend ReadOnly Property 人字 As System.Drawing.Bitmap
            Get
                Return Picture("PlaneDrawLib.人字.png")
            End Get
        End Property

        Friend ReadOnly Property 错位 As System.Drawing.Bitmap
            Get
                Return Picture("PlaneDrawLib.错位.png")
            End Get
        End Property

        Friend ReadOnly Property 连续 As System.Drawing.Bitmap
            Get
                Return Picture("PlaneDrawLib.连续.png")
            End Get
        End Property

        Friend ReadOnly Property 楼梯剖面410 As System.Drawing.Bitmap
            Get
                Return Picture("PlaneDrawLib.楼梯剖面410.png")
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
