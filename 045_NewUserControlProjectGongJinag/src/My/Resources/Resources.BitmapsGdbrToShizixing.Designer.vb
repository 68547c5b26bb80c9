Option Strict On
Option Explicit On

Imports System

Namespace My.Resources

    Partial Public Module Resources

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Gdbr_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Gdbr_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property gddj() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("gddj", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property gddj_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("gddj_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property gdGcsz() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("gdGcsz", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property gdGcsz_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("gdGcsz_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property gdlg() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("gdlg", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property gdlg_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("gdlg_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property gdlj() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("gdlj", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property gdlj_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("gdlj_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Gdsh() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Gdsh", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Gdsh_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Gdsh_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property GJCC() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GJCC", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property GJCC_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GJCC_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Gjfl() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Gjfl", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Gjfl_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Gjfl_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Gjxy() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Gjxy", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Gjxy_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Gjxy_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property help() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("help", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property help_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("help_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property jdss() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("jdss", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property jdss_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("jdss_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Jsgc() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Jsgc", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Jsgc_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Jsgc_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property jxhjd() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("jxhjd", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property lcsw() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("lcsw", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property lcsw_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("lcsw_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property line() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("line", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property logo2BIM() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("logo2BIM", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property MXJC() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MXJC", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property MXJC_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MXJC_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property node() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("node", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property ntsb() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ntsb", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property ntsb_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ntsb_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property qcbb() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("qcbb", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property qcbb_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("qcbb_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Qchl() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Qchl", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Qchl_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Qchl_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property qjlj() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("qjlj", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property qjlj_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("qjlj_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Qjpx() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Qjpx", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Qjpx_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Qjpx_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property qq() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("qq", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property qq_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("qq_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property QQ群() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("QQ群", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property qq群1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("qq群1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Question() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Question", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Question_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Question_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property qysw() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("qysw", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property qysw_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("qysw_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property rebar01() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("rebar01", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property rebar01_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("rebar01_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Revit提量() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Revit提量", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property R区域查量() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("R区域查量", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property R报表预览() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("R报表预览", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property R钢筋明细() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("R钢筋明细", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property sk() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sk", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property spjc() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("spjc", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property spjc_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("spjc_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Sxbj() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Sxbj", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Sxbj_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Sxbj_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Sxck() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Sxck", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Sxck_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Sxck_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property wtdlp() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("wtdlp", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property wtdlp_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("wtdlp_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property wylj() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("wylj", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property wylj_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("wylj_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Xtdy() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Xtdy", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Xtdy_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Xtdy_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Xtfl() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Xtfl", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Xtfl_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Xtfl_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Xtsz() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Xtsz", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Xtsz_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Xtsz_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property ylcs() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ylcs", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property ylcs_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ylcs_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Zdj() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Zdj", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Zdj_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Zdj_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Znkd() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Znkd", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property Znkd_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Znkd_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 三角上腋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("三角上腋", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 三角下腋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("三角下腋", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 上口防水() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("上口防水", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 上移行() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("上移行", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 下移行() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("下移行", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 从其他层复制() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("从其他层复制", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 从其他层复制_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("从其他层复制_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 从其他标高复制() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("从其他标高复制", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 从其他标高复制_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("从其他标高复制_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 休息平台钢筋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("休息平台钢筋", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 休息平台钢筋_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("休息平台钢筋_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 使用说明() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("使用说明", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 使用说明_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("使用说明_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 侧壁防水() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("侧壁防水", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 修改砼强度() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("修改砼强度", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 修改砼强度_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("修改砼强度_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 修改类型() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("修改类型", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 修改类型_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("修改类型_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 删除() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("删除", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 删除吊筋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("删除吊筋", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 删除吊筋_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("删除吊筋_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 删除吊筋箍筋1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("删除吊筋箍筋1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 删除梁支座() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("删除梁支座", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 删除梁支座_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("删除梁支座_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 删除梁支座_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("删除梁支座_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 删除梁支座1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("删除梁支座1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 删除钢筋() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("删除钢筋", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 删除钢筋_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("删除钢筋_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 删除钢筋_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("删除钢筋_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 删除钢筋_t() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("删除钢筋_t", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 加入QQ群() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("加入QQ群", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 区域三维() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("区域三维", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 区域三维1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("区域三维1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 区域查量() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("区域查量", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 区域查量_s() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("区域查量_s", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Public ReadOnly Property 十字形下沉后浇带() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("十字形下沉后浇带", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
