''' <summary>
''' Holds one URL configuration entry: an address, type number, ID, key and default flag, plus a
''' rule-update URL, an online family library URL, a login order of lock kinds and a map from
''' product to authorization string. It derives from BaseModel and can be built either empty or from
''' the four core values.
''' </summary>
Friend NotInheritable Class UrlTypeModel
    Inherits BaseModel

    Public Property Url As String = ""
    Public Property typeId As Integer = 0
    Public Property ID As String = ""
    Public Property Key As String = ""
    Public Property IsDefault As Boolean = False


    ''' <summary>
    ''' 云锁用更新规则
    ''' </summary>
    ''' <returns></returns>
    Public Property YunRuleAPIUrl As String = ""

    ''' <summary>
    ''' 在线族库账号
    ''' </summary>
    ''' <returns></returns>
    Public Property OnlineFamilyLibraryUrl As String = ""

    ''' <summary>
    ''' 登录排序，默认0升，1降
    ''' </summary>
    ''' <returns></returns>
    Public Property SortLockList As List(Of LockToolTypesEnum) = New List(Of LockToolTypesEnum)

    ''' <summary>
    ''' 授权对应
    ''' </summary>
    ''' <returns></returns>
    Public Property AuthorizeDic As Dictionary(Of SpecialtyProductEnum, String)

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Sets only the four core values; the other properties keep their initializers, and
    ''' AuthorizeDic stays Nothing because it has none.
    ''' </summary>
    Public Sub New(typeId As Integer, url As String, id As String, key As String)
        Me.typeId = typeId
        Me.Url = url
        Me.ID = id
        Me.Key = key
    End Sub
End Class
