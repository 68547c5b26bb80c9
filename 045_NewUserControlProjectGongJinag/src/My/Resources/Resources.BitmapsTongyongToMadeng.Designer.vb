Namespace My.Resources
    
    '''<summary>
    '''  一个强类型的资源类，用于查找本地化的字符串等。
    '''</summary>
    Partial Public Module Resources
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 通用工具技巧4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("通用工具技巧4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 通用工具技巧5() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("通用工具技巧5", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 通用工具技巧6() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("通用工具技巧6", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 通用工具技巧7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("通用工具技巧7", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 钢筋图库() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("钢筋图库", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 钢筋定义() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("钢筋定义", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 钢筋定义1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("钢筋定义1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 钢筋定义技巧1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("钢筋定义技巧1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 钢筋定义技巧2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("钢筋定义技巧2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 钢筋定义技巧3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("钢筋定义技巧3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 钢筋定义技巧4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("钢筋定义技巧4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 钢筋定义技巧5() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("钢筋定义技巧5", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 钢筋属性_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("钢筋属性_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 钢筋属性1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("钢筋属性1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 钢筋布置_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("钢筋布置_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 钢筋提取转化1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("钢筋提取转化1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 钢筋明细_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("钢筋明细_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 钢筋显示() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("钢筋显示", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 钢筋显示_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("钢筋显示_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 钢筋显示_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("钢筋显示_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 钢筋表转化() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("钢筋表转化", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 钢筋表转化_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("钢筋表转化_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 钢筋表转化1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("钢筋表转化1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 钢筋设置1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("钢筋设置1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 链接CAD1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("链接CAD1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 错误报告() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("错误报告", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 错误报告_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("错误报告_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 错误报告_s1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("错误报告_s1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 镜像() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("镜像", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 门窗洞转化1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("门窗洞转化1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 阶梯下沉后浇带() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("阶梯下沉后浇带", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 阶梯形后浇带() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("阶梯形后浇带", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 随板调高() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("随板调高", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 面筋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("面筋", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 面筋_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("面筋_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 面筋_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("面筋_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 顶平板() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("顶平板", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 顶底不平板() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("顶底不平板", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 预留参数调整1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("预留参数调整1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 风管壁厚设置1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("风管壁厚设置1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 马凳筋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("马凳筋", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 马凳筋_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("马凳筋_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 马凳筋_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("马凳筋_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
