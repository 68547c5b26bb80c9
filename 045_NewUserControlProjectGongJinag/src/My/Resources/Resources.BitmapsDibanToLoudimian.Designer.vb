Option Strict On
Option Explicit On

Namespace My.Resources

    Partial Public Module Resources

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 底板防水() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("底板防水", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 底筋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("底筋", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 底筋_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("底筋_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 底筋_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("底筋_t", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 异形洞口形式一() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("异形洞口形式一", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 异形洞口形式一s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("异形洞口形式一s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 异形洞口形式二() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("异形洞口形式二", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 异形洞口形式二s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("异形洞口形式二s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 手动设置单梁() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("手动设置单梁", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 手动避让1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("手动避让1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 批量加后缀名() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("批量加后缀名", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 批量加后缀名_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("批量加后缀名_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 批量工具() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("批量工具", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 批量工具_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("批量工具_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 批量改名() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("批量改名", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 批量改名_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("批量改名_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 授权() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("授权", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 授权_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("授权_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 放射筋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("放射筋", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 放射筋_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("放射筋_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 放射筋_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("放射筋_t", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 新增行() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("新增行", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 新手指引() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("新手指引", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 显示吊筋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("显示吊筋", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 显示吊筋_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("显示吊筋_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 晨曦科技首页() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("晨曦科技首页", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 智能布置() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("智能布置", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 智能开洞1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("智能开洞1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 智能翻模() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("智能翻模", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 智能避让1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("智能避让1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 更新数据() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("更新数据", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 更新数据_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("更新数据_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 板分割() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("板分割", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 板分离() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("板分离", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 板带布置() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("板带布置", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 板带布置_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("板带布置_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 板洞补强筋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("板洞补强筋", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 板洞补强筋_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("板洞补强筋_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 板洞补强筋1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("板洞补强筋1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 板筋布置() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("板筋布置", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 板筋布置_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("板筋布置_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 板筋布置1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("板筋布置1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 板筋布置技巧() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("板筋布置技巧", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 板筋布置技巧1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("板筋布置技巧1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 板筋布置技巧2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("板筋布置技巧2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 板筋布置技巧3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("板筋布置技巧3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 板筋标高复制() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("板筋标高复制", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 板筋楼层复制() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("板筋楼层复制", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 板负筋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("板负筋", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 板负筋_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("板负筋_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 板负筋_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("板负筋_t", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 构件分类() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("构件分类", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 构件分类1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("构件分类1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 构件筛选() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("构件筛选", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 构件筛选_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("构件筛选_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 构件配色() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("构件配色", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 构件配色_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("构件配色_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 查改吊筋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("查改吊筋", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 查改吊筋_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("查改吊筋_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 查改吊筋箍筋1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("查改吊筋箍筋1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 查看PDF帮助() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("查看PDF帮助", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 查看布筋范围() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("查看布筋范围", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 查看布筋范围_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("查看布筋范围_t", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 查看梁支座() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("查看梁支座", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 查看梁支座__s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("查看梁支座__s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 查看梁支座1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("查看梁支座1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 柱上板带() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("柱上板带", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 柱上板带_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("柱上板带_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 柱上板带_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("柱上板带_t", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 柱墙随基础顶() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("柱墙随基础顶", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 柱转化1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("柱转化1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 柱钢筋转化() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("柱钢筋转化", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 柱钢筋转化_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("柱钢筋转化_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 柱钢筋转化1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("柱钢筋转化1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 标准层复制() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("标准层复制", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 校核梁信息() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("校核梁信息", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 梁侧装饰() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("梁侧装饰", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 梁加腋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("梁加腋", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 梁加腋_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("梁加腋_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 梁加腋_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("梁加腋_t", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 梁加腋_手动布置() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("梁加腋_手动布置", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 梁原位标注_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("梁原位标注_t", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 梁原位标注1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("梁原位标注1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 梁合并() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("梁合并", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 梁名称转化1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("梁名称转化1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 梁在柱内相() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("梁在柱内相", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 梁在柱内相交1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("梁在柱内相交1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 梁墙交叉处_三角形_上腋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("梁墙交叉处_三角形_上腋", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 梁墙交叉处_三角形_下腋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("梁墙交叉处_三角形_下腋", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 梁墙交叉处_三角形_侧腋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("梁墙交叉处_三角形_侧腋", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 梁平法_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("梁平法_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 梁平法_30() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("梁平法_30", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 梁柱交叉处_三角形_上腋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("梁柱交叉处_三角形_上腋", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 梁柱交叉处_三角形_下腋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("梁柱交叉处_三角形_下腋", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 梁柱交叉处_三角形_侧腋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("梁柱交叉处_三角形_侧腋", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 梁梁交叉处_三角形_侧腋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("梁梁交叉处_三角形_侧腋", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 梁跨重组() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("梁跨重组", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 梁转化1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("梁转化1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 梁钢筋转化() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("梁钢筋转化", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 梁钢筋转化_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("梁钢筋转化_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 梁钢筋转化1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("梁钢筋转化1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 梯段钢筋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("梯段钢筋", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 梯段钢筋_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("梯段钢筋_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 梯段钢筋_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("梯段钢筋_t", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 楼地面设置() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("楼地面设置", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 楼地面设置_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("楼地面设置_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 楼地面设置_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("楼地面设置_t", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 楼地面起卷() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("楼地面起卷", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 楼地面起卷_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("楼地面起卷_s", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 楼地面起卷_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("楼地面起卷_t", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
