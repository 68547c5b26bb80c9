' My.Resources of 040 WelreMex: the project's resource file is absent from the first commit. The images the forms
' read (buttons and the support-layout flow picture) are absent art, so each is a blank placeholder image.
Namespace My.Resources
    Friend Module Resources
        Friend ReadOnly Property paramsSelect As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(32, 32)
            End Get
        End Property
        Friend ReadOnly Property 上移 As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(32, 32)
            End Get
        End Property
        Friend ReadOnly Property 下移 As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(32, 32)
            End Get
        End Property
        Friend ReadOnly Property 分层 As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(32, 32)
            End Get
        End Property
        Friend ReadOnly Property 支吊架布置流程 As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(32, 32)
            End Get
        End Property
        Friend ReadOnly Property 梁侧 As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(32, 32)
            End Get
        End Property
        Friend ReadOnly Property 置底 As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(32, 32)
            End Get
        End Property
        Friend ReadOnly Property 置顶 As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(32, 32)
            End Get
        End Property
    End Module
End Namespace
