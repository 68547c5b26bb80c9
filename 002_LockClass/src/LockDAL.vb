' Acts as the front IBaseLockBLL that passes each interface call along a chain of concrete
' implementations (SingleLockBLL, YunLockBLL, MemberBLL). The constructor builds that chain from
' the SortLockList of the default UrlTypeModel. ExecutFun walks the chain in the
' SortedDictionary's key order and invokes the named method on each implementation through
' FactoryDAL. It stops at the first implementation whose result counts as success, or that sets
' its IsCurrentEnd flag. The last result seen is returned, and LoockToolTyp records which
' implementation was tried last. The URL config must resolve to a model before the constructor can
' build anything.
Imports System.Reflection
Imports LockClass.BasicsDefClass
Imports System.IO

''' <summary>
''' 锁操作类
''' </summary>
''' <remarks></remarks>
Public Class LockDAL
    Implements IBaseLockBLL
    Private mIsCurrentEnd As Boolean = True
    ' 加密锁
    Private bll As IBaseLockBLL
    ' Url参数列表
    Private urlTypeList As List(Of UrlTypeModel)
    ''' <summary>
    ''' Keyed by lock type, so iteration follows the enum's sort order, not the SortLockList order.
    ''' A type listed twice in SortLockList makes Add throw an ArgumentException.
    ''' </summary>
    Private mSortDic As SortedDictionary(Of LockToolTypesEnum, IBaseLockBLL)
    ''' <summary>
    ''' Set by ExecutFun to the type of each implementation as it is tried, so after a call it names
    ''' the last one tried. It stays 未知 until the first call.
    ''' </summary>
    Private mCurrentLoockToolTyp As LockToolTypesEnum = LockToolTypesEnum.未知

    'config文件目录
    Private Path As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\"

    ' Url对象
    Friend mCurrentUrlTypeModel As UrlTypeModel

    Public ReadOnly Property LoockToolTyp As LockToolTypesEnum
        Get
            Return mCurrentLoockToolTyp
        End Get
    End Property

    Public Property IsCurrentEnd As Boolean Implements IBaseLockBLL.IsCurrentEnd
        Get
            Return mIsCurrentEnd
        End Get
        Set(value As Boolean)
            mIsCurrentEnd = value
        End Set
    End Property

    ''' <summary>
    ''' 获取当前url
    ''' </summary>
    ''' <param name="path"></param>
    ''' <returns></returns>
    Private Function GetUrl(path As String) As UrlTypeModel
        ' Loads the URL list from the given config only when the list is missing or empty, then
        ' takes the default model through GetDefaultModel(1).
        Dim Urls = UrlType.UrlTypeList
        If Urls Is Nothing OrElse Urls.Count = 0 Then
            UrlType.InitData(path)
        End If
        Return UrlType.GetDefaultModel(1)
    End Function

    Public Sub New()
        ' The URL model must be resolved first, because its SortLockList decides which
        ' implementations exist, and each implementation receives it in its constructor.
        mCurrentUrlTypeModel = GetUrl(Path & "\Areaconfig\UrlConfig.xml")
        mSortDic = New SortedDictionary(Of LockToolTypesEnum, IBaseLockBLL)()
        For Each item In mCurrentUrlTypeModel.SortLockList
            Dim bll As IBaseLockBLL = Nothing
            ' Types outside these three cases leave bll as Nothing and are skipped, so the chain
            ' can be shorter than SortLockList.
            Select Case item
                Case LockClass.LockToolTypesEnum.硬件锁
                    bll = BaseBLL.Create(Of SingleLockBLL)(item, mCurrentUrlTypeModel)
                Case LockClass.LockToolTypesEnum.云锁
                    bll = BaseBLL.Create(Of YunLockBLL)(item, mCurrentUrlTypeModel)
                Case LockClass.LockToolTypesEnum.会员账户锁
                    bll = BaseBLL.Create(Of MemberBLL)(item, mCurrentUrlTypeModel)
            End Select
            If bll IsNot Nothing Then
                mSortDic.Add(item, bll)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns Nothing rather than throwing when that type was not configured.
    ''' </summary>
    Friend Function GetLockBll(en As LockToolTypesEnum) As IBaseLockBLL
        If mSortDic.ContainsKey(en) Then
            Return mSortDic.Item(en)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Success rules per result type are: Boolean True; a non-empty Dictionary(Of String, String);
    ''' Tuple(Of Boolean, String) with Item1 True; Tuple(Of Object, String) with Item1 not Nothing;
    ''' Tuple(Of Integer, String) with Item1 = 1. Any other result, including Nothing, leaves rev
    ''' unchanged and the loop moves on. Example: if the first implementation returns (False, "x")
    ''' and the second returns (True, "y"), rev ends as (True, "y").
    ''' </summary>
    Private Function ExecutFun(funName As String, paramObj As Object()) As Object
        Dim rev As Object = Nothing
        For Each it In mSortDic
            mCurrentLoockToolTyp = it.Key
            Dim bll As IBaseLockBLL = it.Value
            ' Cleared before each call, so the implementation can set it during the call to stop
            ' the chain even when its result is not a success.
            bll.IsCurrentEnd = False
            Dim resultObj As Object = FactoryDAL.ExecuteFunction(Of IBaseLockBLL)(bll, funName, paramObj)
            If TypeOf resultObj Is Boolean Then
                rev = resultObj
                If CBool(resultObj) Then
                    Exit For
                End If
            Else
                If TypeOf resultObj Is Dictionary(Of String, String) Then
                    Dim dic = TryCast(resultObj, Dictionary(Of String, String))
                    rev = dic
                    If dic IsNot Nothing AndAlso dic.Count > 0 Then
                        Exit For
                    End If
                Else
                    If TypeOf resultObj Is Tuple(Of Boolean, String) Then
                        Dim obj = TryCast(resultObj, Tuple(Of Boolean, String))
                        rev = obj
                        If obj IsNot Nothing AndAlso obj.Item1 Then
                            Exit For
                        End If
                    Else
                        If TypeOf resultObj Is Tuple(Of Object, String) Then
                            Dim obj = TryCast(resultObj, Tuple(Of Object, String))
                            rev = obj
                            If obj IsNot Nothing AndAlso obj.Item1 IsNot Nothing Then
                                Exit For
                            End If
                        ElseIf TypeOf resultObj Is Tuple(Of Integer, String) Then
                            ' IsCheckMajorCalculate's code: 1 is a licence
                            rev = resultObj
                            If CType(resultObj, Tuple(Of Integer, String)).Item1 = 1 Then
                                Exit For
                            End If
                        End If
                    End If
                End If
            End If

            ' Checked after the result is stored, so a result that is not a success still becomes
            ' rev before the chain stops.
            If bll.IsCurrentEnd Then
                Exit For
            End If
        Next
        ' If every implementation fails, rev is the last recognised failing result. With an empty
        ' chain it is Nothing.
        Return rev
    End Function

#Region "IBaseLockBLL 成员"
    ''' <summary>
    ''' 登录默认
    ''' </summary>
    ''' <returns></returns>
    Public Function LoginDefaulte() As Boolean Implements IBaseLockBLL.LoginDefaulte
        ' CBool(Nothing) yields False, so an empty chain or an unrecognised result reads as False.
        Return CBool(ExecutFun("LoginDefaulte", Nothing))
    End Function

    ''' <summary>
    ''' 获取用户信息
    ''' </summary>
    ''' <returns></returns>
    Public Function GetUserInfo() As Tuple(Of Object, String) Implements IBaseLockBLL.GetUserInfo
        ' CType of Nothing gives Nothing, so callers must handle a missing tuple when no
        ' implementation returned one.
        Return CType(ExecutFun("GetUserInfo", Nothing), Tuple(Of Object, String))
    End Function

    ''' <summary>
    ''' 判断是否在线
    ''' </summary>
    ''' <returns></returns>
    Public Function IsOnLine() As Boolean Implements IBaseLockBLL.IsOnLine
        Return CBool(ExecutFun("IsOnLine", Nothing))
    End Function

    ''' <summary>
    ''' 退出登录
    ''' </summary>
    ''' <param name="isDeleToken"></param>
    ''' <returns></returns>
    Public Function UserLoginOut(Optional isDeleToken As Boolean = False) As Boolean Implements IBaseLockBLL.UserLoginOut
        Return CBool(ExecutFun("UserLoginOut", {isDeleToken}))
    End Function

    ''' <summary>
    ''' 登录
    ''' </summary>
    ''' <param name="params"></param>
    ''' <returns></returns>
    Public Function UserLogin(ParamArray params As Object()) As Tuple(Of Boolean, String) Implements IBaseLockBLL.UserLogin
        ' params is wrapped in one more array, so the reflected call hands the whole ParamArray to
        ' each implementation's UserLogin as its single argument.
        Return CType(ExecutFun("UserLogin", New Object() {params}), Tuple(Of Boolean, String))
    End Function

    ''' <summary>
    ''' 判断是否过期
    ''' </summary>
    ''' <param name="isHintMsg"></param>
    ''' <returns></returns>
    Public Function UserIsOverdue(isHintMsg As Boolean) As Boolean Implements IBaseLockBLL.UserIsOverdue
        Return CBool(ExecutFun("UserIsOverdue", {isHintMsg}))
    End Function

    ''' <summary>
    ''' 专业权限列表
    ''' </summary>
    ''' <returns></returns>
    Public Function PermissionMajorType() As Dictionary(Of String, String) Implements IBaseLockBLL.PermissionMajorType
        ' Can return Nothing when no implementation produced a dictionary. An empty dictionary
        ' from one implementation lets the next one be tried.
        Return CType(ExecutFun("PermissionMajorType", Nothing), Dictionary(Of String, String))
    End Function

    ''' <summary>
    ''' 检验专业有没有过期
    ''' </summary>
    ''' <param name="product"></param>
    ''' <returns></returns>
    Public Function IsCheckMajor(product As SpecialtyProductEnum) As Tuple(Of Boolean, String) Implements IBaseLockBLL.IsCheckMajor
        Return CType(ExecutFun("IsCheckMajor", {product}), Tuple(Of Boolean, String))
    End Function

    ''' <summary>
    ''' 工程算量检验专业有没有过期
    ''' </summary>
    ''' <param name="specProduct"></param>
    ''' <param name="areaName"></param>
    ''' <returns></returns>
    Public Function IsCheckMajorCalculate(specProduct As SpecialtyProductEnum, areaName As String) As Tuple(Of Integer, String) Implements IBaseLockBLL.IsCheckMajorCalculate
        ' The Integer code lets ExecutFun treat only 1 as success. Any other code, such as the 2
        ' that MemberBLL returns, keeps the chain going.
        Return CType(ExecutFun("IsCheckMajorCalculate", New Object() {specProduct, areaName}), Tuple(Of Integer, String))
    End Function
#End Region
End Class
