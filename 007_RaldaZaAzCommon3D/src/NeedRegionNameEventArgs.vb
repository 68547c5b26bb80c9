''' <summary>
''' 需要区域名称时的事件参数：处理者按区域编号填写区域名称。
''' (The first commit lacks this class; written from ProjectDocument.NotifyGetRegionName and PhysicalQuantity.)
''' </summary>
Public Class NeedRegionNameEventArgs
    Inherits EventArgs

    Private ReadOnly _regionId As Long

    Public ReadOnly Property RegionId As Long
        Get
            Return _regionId
        End Get
    End Property

    ''' <summary>
    ''' 区域名称，由事件处理者填写；没有处理者时为空字符串
    ''' </summary>
    Public Property RegionName As String = ""

    Public Sub New(regionId As Long)
        _regionId = regionId
    End Sub
End Class
