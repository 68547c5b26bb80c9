Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  一个强类型的资源类，用于查找本地化的字符串等。
    '''</summary>
    Public Partial Module Resources
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 十字形后浇带() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("十字形后浇带", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 单构件查量() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("单构件查量", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 单构件计算1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("单构件计算1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 单构件钢筋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("单构件钢筋", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 单构件钢筋_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("单构件钢筋_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 单根钢筋_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("单根钢筋_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 单根钢筋_30() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("单根钢筋_30", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 双向布置() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("双向布置", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 反梁() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("反梁", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 反梁_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("反梁_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 反梁_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("反梁_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 合并梁() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("合并梁", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 合并梁_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("合并梁_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 合并梁_30() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("合并梁_30", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 合并梁S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("合并梁S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 吊顶设置() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("吊顶设置", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 吊顶设置_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("吊顶设置_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 吊顶设置_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("吊顶设置_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 吊顶高度设置技巧() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("吊顶高度设置技巧", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 图形算量_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("图形算量_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 图纸显隐() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("图纸显隐", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 图纸显隐_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("图纸显隐_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 圆形洞口形式一() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("圆形洞口形式一", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 圆形洞口形式一s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("圆形洞口形式一s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 圆形洞口形式二() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("圆形洞口形式二", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 圆形洞口形式二s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("圆形洞口形式二s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 圆形绘制() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("圆形绘制", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 在线升级() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("在线升级", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 在线购买() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("在线购买", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 在线购买_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("在线购买_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 基础梁腰筋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("基础梁腰筋", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 基础梁腰筋_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("基础梁腰筋_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 基础梁腰筋_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("基础梁腰筋_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 基础梁转化1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("基础梁转化1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 基础注释() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("基础注释", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 墙下无梁附加板筋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("墙下无梁附加板筋", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 墙下无梁附加板筋_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("墙下无梁附加板筋_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 墙下无梁附加板筋_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("墙下无梁附加板筋_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 墙体拉结筋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("墙体拉结筋", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 墙体拉结筋_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("墙体拉结筋_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 墙在柱内相交() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("墙在柱内相交", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 墙在柱内相交1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("墙在柱内相交1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 墙转化1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("墙转化1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 复制到其他层() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("复制到其他层", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 复制到其他层_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("复制到其他层_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 复制到其他标高() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("复制到其他标高", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 复制到其他标高_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("复制到其他标高_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 多构件查量() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("多构件查量", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 多构件查量_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("多构件查量_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 对齐() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("对齐", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 导航树() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("导航树", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 导航树_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("导航树_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 屋面装饰() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("屋面装饰", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 屋面起卷() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("屋面起卷", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 工程做法表案例图() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("工程做法表案例图", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 工程布置_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("工程布置_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 工程设置() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("工程设置", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 工程设置1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("工程设置1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置内墙面() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置内墙面", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置后浇带() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置后浇带", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置圈梁() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置圈梁", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置土方() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置土方", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置垫层() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置垫层", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置基坑大开挖() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置基坑大开挖", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置墙保温() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置墙保温", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置墙裙() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置墙裙", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置外墙防水() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置外墙防水", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置外墙面() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置外墙面", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置天棚() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置天棚", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置屋面起卷() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置屋面起卷", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置底板() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置底板", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置底板_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置底板_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置建筑面积() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置建筑面积", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置房间装饰技巧1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置房间装饰技巧1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置房间装饰技巧2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置房间装饰技巧2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置房间装饰技巧3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置房间装饰技巧3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置房间装饰技巧4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置房间装饰技巧4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置构造柱() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置构造柱", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置柱保温() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置柱保温", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置柱面() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置柱面", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置梁保温() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置梁保温", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置楼地面() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置楼地面", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置楼板() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置楼板", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置楼板_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置楼板_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置汇总() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置汇总", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置电梯井壁() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置电梯井壁", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置砖模() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置砖模", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置窗台() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置窗台", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置脚手架() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置脚手架", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置踢脚() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置踢脚", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 布置过梁() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布置过梁", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 帮助() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("帮助", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 平法表格new() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("平法表格new", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 平法输入1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("平法输入1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 平法输入new() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("平法输入new", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 平齐工具() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("平齐工具", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 序列1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("序列1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 序列10() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("序列10", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 序列11() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("序列11", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 序列12() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("序列12", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 序列2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("序列2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 序列3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("序列3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 序列4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("序列4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 序列5() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("序列5", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 序列6() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("序列6", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 序列7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("序列7", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 序列8() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("序列8", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 序列9() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("序列9", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 应用同名称板() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("应用同名称板", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 应用同名称板_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("应用同名称板_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 底平板() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("底平板", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
