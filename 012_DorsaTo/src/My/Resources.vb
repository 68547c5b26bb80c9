' My.Resources of 012 DorsaTo: the project's resource file is absent from the first commit. What the files read are
' the pictures of the chamfer window (倒角示意图2) and of the manual-avoidance window (brdc2, brsc2, 单侧, 双侧:
' single/double detour, about the centre or from outside); the art is absent, so each is a blank placeholder image.
Namespace My.Resources

    Friend Module Resources
        Private Function Blank() As System.Drawing.Bitmap
            Return New System.Drawing.Bitmap(160, 120)
        End Function

        Friend ReadOnly Property 倒角示意图2 As System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property

        Friend ReadOnly Property brdc2 As System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property

        Friend ReadOnly Property brsc2 As System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property

        Friend ReadOnly Property 单侧 As System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property

        Friend ReadOnly Property 双侧 As System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
    End Module
End Namespace
