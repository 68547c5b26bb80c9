Imports RaldaZa.AzBase3D.BaseData

''' <summary>
''' 系统列表的当前系统将要改变时的事件参数。
''' (The first commit lacks this class; written from SystemListControl.)
''' </summary>
Public Class ActiveSystemChangingEventArgs
    Inherits EventArgs

    Private ReadOnly _newSystem As AzSystemBase
    Private ReadOnly _oldSystem As AzSystemBase

    ''' <summary>将成为当前系统的系统</summary>
    Public ReadOnly Property NewSystem As AzSystemBase
        Get
            Return _newSystem
        End Get
    End Property

    ''' <summary>原当前系统</summary>
    Public ReadOnly Property OldSystem As AzSystemBase
        Get
            Return _oldSystem
        End Get
    End Property

    Public Sub New(newSystem As AzSystemBase, oldSystem As AzSystemBase)
        _newSystem = newSystem
        _oldSystem = oldSystem
    End Sub
End Class
