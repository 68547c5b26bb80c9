Namespace My.Resources
    ''' <summary>
    ''' The pictures the forms read through My.Resources (the tree has neither the art nor its .resx): each is a blank
    ''' placeholder image of the size the forms show it at.
    ''' </summary>
    Friend Module Resources
        ''' <summary>a family without a preview picture (96 x 96)</summary>
        Friend ReadOnly Property 下载 As System.Drawing.Bitmap
            Get
                Return Blank(96)
            End Get
        End Property
        Friend ReadOnly Property 重新下载 As System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property 叉__3_ As System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property _04_delete As System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property _05_movedown As System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property _06_moveup As System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property _09_newchild As System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property _10_newparent As System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property
        Friend ReadOnly Property _11_rename As System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property

        Private Function Blank(size As Integer) As System.Drawing.Bitmap
            Return New System.Drawing.Bitmap(size, size)
        End Function
    End Module
End Namespace
