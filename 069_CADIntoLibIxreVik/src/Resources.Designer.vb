
'''<summary>
'''  一个强类型的资源类，用于查找本地化的字符串等。
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
Friend Class Resources
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    Friend Sub New()
    End Sub
    
    '''<summary>
    '''  返回此类使用的缓存的 ResourceManager 实例。
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("CADIntoLibIxreVik.Resources", GetType(Resources).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '''<summary>
    '''  使用此强类型资源类，为所有资源查找
    '''  重写当前线程的 CurrentUICulture 属性。
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    '''<summary>
    '''  查找 System.Drawing.Bitmap 类型的本地化资源。
    '''</summary>
    Friend Shared ReadOnly Property lQLPDhrTxxII_y3NAs3NA_awipTyz_X7jqsBiDggoUBPAA_1014_717() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("lQLPDhrTxxII_y3NAs3NA_awipTyz_X7jqsBiDggoUBPAA_1014_717", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  查找 System.Drawing.Bitmap 类型的本地化资源。
    '''</summary>
    Friend Shared ReadOnly Property lQLPDhrTxxII_yfNAfbNA_SwWAiIp3cToGMBiDggmoAUAA_1012_502() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("lQLPDhrTxxII_yfNAfbNA_SwWAiIp3cToGMBiDggmoAUAA_1012_502", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  查找 System.Drawing.Bitmap 类型的本地化资源。
    '''</summary>
    Friend Shared ReadOnly Property lQLPJxaVcj4_w5nMyMzIsJRyrbfJacyYAvXrR2tAYQA_200_200() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("lQLPJxaVcj4_w5nMyMzIsJRyrbfJacyYAvXrR2tAYQA_200_200", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  查找 System.Drawing.Bitmap 类型的本地化资源。
    '''</summary>
    Friend Shared ReadOnly Property 基础注释() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("基础注释", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
End Class
