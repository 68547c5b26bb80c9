' My.Resources of this part: the pictures that its forms show (buttons, check boxes, the workflow guide, the cut
' settings). The art isn't in the tree, so each is a blank placeholder image. The workflow guide's pictures (ProcessForm)
' are the ones that the program would decrypt: they stay blank as well.
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Private Function Blank() As Global.System.Drawing.Bitmap
            Return New Global.System.Drawing.Bitmap(16, 16)
        End Function
        Friend ReadOnly Property CheckChecked() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property CheckIndeterminate() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property CheckUnchecked() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property _next() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property back() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property close() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property fashion1() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property fashion2() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property fashion3() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property line() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property logo2BIM() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 上移() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 下移() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 删除() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 墙切墙() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 复制() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 序列1() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 序列10() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 序列11() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 序列12() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 序列2() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 序列3() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 序列4() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 序列5() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 序列6() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 序列7() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 序列8() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 序列9() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 底平板() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 新建() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 施工段1() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 施工段2() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 板切墙() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 柱切墙() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 柱切板() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 柱切梁() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 柱切砼墙() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 梁切墙() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 梁切板() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 梁切梁() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 楼地面起卷设置() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 砼切墙() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 砼切板() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 砼切梁() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 顶平板() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property 顶底不平板() As Global.System.Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
    End Module
End Namespace
