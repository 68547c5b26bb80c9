Namespace My.Resources
    ''' <summary>
    ''' The pictures the forms read through My.Resources (button icons, the section sketch). The art itself is
    ''' missing from the tree, so each is a blank placeholder image (embedded from Resources\).
    ''' </summary>
    Friend Module Resources
        Friend ReadOnly Property 上移 As System.Drawing.Bitmap
            Get
                Return Picture()
            End Get
        End Property
        Friend ReadOnly Property 下移 As System.Drawing.Bitmap
            Get
                Return Picture()
            End Get
        End Property
        Friend ReadOnly Property 刷新全部 As System.Drawing.Bitmap
            Get
                Return Picture()
            End Get
        End Property
        Friend ReadOnly Property 刷新当前页 As System.Drawing.Bitmap
            Get
                Return Picture()
            End Get
        End Property
        Friend ReadOnly Property 剖切面示意图 As System.Drawing.Bitmap
            Get
                Return Picture()
            End Get
        End Property
        Friend ReadOnly Property 导出cad As System.Drawing.Bitmap
            Get
                Return Picture()
            End Get
        End Property
        Friend ReadOnly Property 导出excel As System.Drawing.Bitmap
            Get
                Return Picture()
            End Get
        End Property
        Friend ReadOnly Property 批量修改 As System.Drawing.Bitmap
            Get
                Return Picture()
            End Get
        End Property
        Friend ReadOnly Property 表格设置 As System.Drawing.Bitmap
            Get
                Return Picture()
            End Get
        End Property
        Private Function Picture() As System.Drawing.Bitmap
            ' a copy, so that the picture does not need the stream once it is closed
            Using stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("LogoInfomation.placeholder.png"),
                  image As New System.Drawing.Bitmap(stream)
                Return New System.Drawing.Bitmap(image)
            End Using
        End Function
    End Module
End Namespace
