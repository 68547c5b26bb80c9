Namespace My.Resources

    Partial Public Module Resources

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 楼地面起卷设置() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("楼地面起卷设置", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 楼层三维() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("楼层三维", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 楼层三维1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("楼层三维1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 楼层梁腰筋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("楼层梁腰筋", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 楼层梁腰筋_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("楼层梁腰筋_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 楼层梁腰筋_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("楼层梁腰筋_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 楼层设置() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("楼层设置", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 楼梯钢筋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("楼梯钢筋", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 楼梯钢筋_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("楼梯钢筋_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 楼梯钢筋_30() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("楼梯钢筋_30", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 楼梯钢筋_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("楼梯钢筋_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 楼梯钢筋_s_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("楼梯钢筋_s_1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 楼梯钢筋_s_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("楼梯钢筋_s_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 模型检查() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("模型检查", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 横向布置___副本() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("横向布置___副本", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 洞口加强筋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("洞口加强筋", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 洞口加强筋_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("洞口加强筋_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 洞口加强筋_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("洞口加强筋_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 清单定额() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("清单定额", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 清单定额1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("清单定额1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 温度筋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("温度筋", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 温度筋_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("温度筋_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 温度筋_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("温度筋_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 版本查询() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("版本查询", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 独立基础转化1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("独立基础转化1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 生成底板() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("生成底板", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 生成板() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("生成板", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 矩形下沉后浇带() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("矩形下沉后浇带", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 矩形后浇带() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("矩形后浇带", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 矩形洞口形式一() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("矩形洞口形式一", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 矩形洞口形式一s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("矩形洞口形式一s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 矩形洞口形式二() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("矩形洞口形式二", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 矩形洞口形式二s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("矩形洞口形式二s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 砼墙表识别() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("砼墙表识别", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 竖向布置___副本() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("竖向布置___副本", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 筏板筋布置1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("筏板筋布置1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 筏板筋布置技巧() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("筏板筋布置技巧", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 筏板筋布置技巧1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("筏板筋布置技巧1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 筏板筋布置技巧2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("筏板筋布置技巧2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 筏板筋布置技巧3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("筏板筋布置技巧3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 筏板连接() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("筏板连接", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 筏板连接_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("筏板连接_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 筏板连接_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("筏板连接_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 箍筋类型() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("箍筋类型", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 箍筋类型1_mxn_() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("箍筋类型1_mxn_", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 箍筋类型2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("箍筋类型2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 箍筋类型3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("箍筋类型3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 箍筋类型4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("箍筋类型4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 箍筋类型5_mxn_y_() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("箍筋类型5_mxn_y_", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 箍筋类型6() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("箍筋类型6", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 箍筋类型7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("箍筋类型7", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 算量流程() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("算量流程", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 管理链接1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("管理链接1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 箭头右() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("箭头右", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 箭头左() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("箭头左", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 系统参数_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("系统参数_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 系统定义1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("系统定义1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 翻模导入() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("翻模导入", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 联系客服() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("联系客服", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 联系客服_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("联系客服_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 自动布筋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("自动布筋", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 自动布筋_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("自动布筋_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 自动生成吊筋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("自动生成吊筋", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 自动生成吊筋_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("自动生成吊筋_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 自动生成吊筋1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("自动生成吊筋1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 自动设置单梁() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("自动设置单梁", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 节点手算() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("节点手算", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 节点手算_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("节点手算_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 表格设置() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("表格设置", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 表转化1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("表转化1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 装饰参数设置() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("装饰参数设置", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 装饰开洞() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("装饰开洞", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 装饰开洞_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("装饰开洞_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 视频教程() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("视频教程", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 视频教程_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("视频教程_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 视频教程1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("视频教程1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 计算报表() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("计算报表", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 计算报表_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("计算报表_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 计算规则调整1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("计算规则调整1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 计算设置() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("计算设置", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 计算设置_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("计算设置_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 计算设置1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("计算设置1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 计算设置技巧() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("计算设置技巧", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 设置梁支座() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("设置梁支座", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 设置梁支座_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("设置梁支座_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 设置梁支座_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("设置梁支座_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 设置梁支座1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("设置梁支座1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 跨中板带() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("跨中板带", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 跨中板带_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("跨中板带_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 跨中板带_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("跨中板带_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 跨板面筋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("跨板面筋", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 跨板面筋_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("跨板面筋_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 跨板面筋_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("跨板面筋_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 跨梁重组技巧1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("跨梁重组技巧1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 跨梁重组技巧2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("跨梁重组技巧2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 跨梁重组技巧3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("跨梁重组技巧3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 跨梁重组技巧4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("跨梁重组技巧4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 跨梁重组技巧5() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("跨梁重组技巧5", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 轴网() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("轴网", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 轴网转化1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("轴网转化1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 辅助点() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("辅助点", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 选面设置() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("选面设置", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 选面设置_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("选面设置_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 选面设置_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("选面设置_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 通用工具() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("通用工具", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 通用工具_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("通用工具_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 通用工具_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("通用工具_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 通用工具技巧1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("通用工具技巧1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 通用工具技巧2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("通用工具技巧2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 通用工具技巧3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("通用工具技巧3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
