' Implements a lock provider backed by a hardware dongle. The constructor keeps only the product
' IDs that pass VerifyLockId, and every later check runs those IDs through SingleLock calls.
' IsOnLine, LoginDefaulte and UserIsOverdue all end in IsExistOneSingleLock, which opens the
' common module once and succeeds on the first ID whose CheckValidRegInfoNew result is 1.
' PermissionMajorType and IsCheckMajor apply the same per-product test, and IsCheckMajorCalculate
' adds an area step for 土建 before delegating to IsCheckMajor. Login and logout only touch the
' saved token and the dongle session, and neither reports success.
Imports FENLALIO
Imports FENLALIO.Model
Imports System.Collections.Generic

''' <summary>
''' Hardware-dongle lock. There is no interactive login; state comes from the dongle and the
''' authorised product IDs.
''' </summary>
Friend Class SingleLockBLL
    Inherits CommonBase
    Implements IBaseLockBLL
    ''' <summary>
    ''' Backing field for IsCurrentEnd; only that property reads or writes it in this class.
    ''' </summary>
    Private mIsCurrentEnd As Boolean = False

    ''' <summary>
    ''' Area name to numeric code, filled once by the constructor and read only by
    ''' IsCheckMajorCalculate.
    ''' </summary>
    Private mDicAreaCode As Dictionary(Of String, Integer)
    Private mUrl As UrlTypeModel = Nothing
    ''' <summary>
    ''' Shadows hides the base class member of the same name, so every use here reads this
    ''' dictionary. Only the constructor fills it, and it stores each value trimmed.
    ''' </summary>
    Private Shadows ReadOnly mAuthorizeDic As New Dictionary(Of SpecialtyProductEnum, String)()
    Friend Sub New(ByVal m As BaseModel)
        ' TryCast gives Nothing when m is not a UrlTypeModel. mAuthorizeDic then stays empty, so
        ' every validity check returns False and PermissionMajorType returns an empty dictionary.
        mUrl = TryCast(m, UrlTypeModel)
        If mUrl IsNot Nothing Then
            For Each item In mUrl.AuthorizeDic
                If VerifyLockId(item.Key, item.Value) Then
                    mAuthorizeDic.Add(item.Key, item.Value.Trim())
                End If
            Next
        End If
        ' Maps each AreaEnum name to its value. Two members sharing one value would give the same
        ' name twice and make Add throw.
        mDicAreaCode = New Dictionary(Of String, Integer)()
        For Each item As AreaEnum In [Enum].GetValues(GetType(AreaEnum))
            mDicAreaCode.Add(item.ToString(), CInt(item))
        Next
    End Sub

    ''' <summary>
    ''' Only runs when the dongle is present. One product returning this error code makes IsOnLine
    ''' report offline.
    ''' </summary>
    Private Function IsAccountKicking() As Boolean
        Try
            ' The dongle counts as present only when CheckDogExist returns exactly 1. Any other
            ' value skips the scan, so a missing dongle is never reported as kicked.
            If (SingleLock.CheckDogExist() = 1) Then
                For Each item In mAuthorizeDic
                    Dim errCode As Integer = SingleLock.CheckLicError(item.Value)
                    ' The first product that returns this code ends the scan, and later products
                    ' are not queried.
                    If errCode = 805306387 Then
                        Return True
                    End If
                Next
            End If
        Catch ex As Exception
            ' The exception is passed to Err and not rethrown, so a failing call is treated as not
            ' kicked.
            Err(LoockToolTyp, "IsExistOneSingleLock", ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>登录状态下只要有一个授权成功  使用成功都为True</summary>
    Private Function IsExistOneSingleLock() As Boolean

        Try
            ' The flag makes OpenCommonMod run once, before the first check, and not at all when
            ' no IDs are authorised.
            Dim isOpenCommon As Boolean = True
            For Each item In mAuthorizeDic
                If (isOpenCommon) Then
                    SingleLock.OpenCommonMod()
                    isOpenCommon = False
                End If
                ' The method returns on the first product that validates. An empty dictionary or
                ' no valid product falls through to False.
                If 1 = SingleLock.CheckValidRegInfoNew(item.Value, 0) Then
                    Return True
                End If

            Next
        Catch ex As Exception
            Err(LoockToolTyp, "IsExistOneSingleLock", ex.Message)
        End Try
        Return False
    End Function

    Public Overrides ReadOnly Property LoockToolTyp As LockToolTypesEnum
        Get
            ' This value tags the error reports and saved tokens that this class writes.
            Return LockToolTypesEnum.硬件锁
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

    ''' <summary>获取客户信息</summary>
    Public Function GetUserInfo() As Tuple(Of Object, String) Implements IBaseLockBLL.GetUserInfo
        ' Returns Nothing rather than a tuple, so callers must check for Nothing before reading
        ' Item1.
        Return Nothing
    End Function

    ''' <summary>
    ''' 用户在云锁内是否在线
    ''' </summary>
    ''' <returns>返回为True,在线,重新登录,返回为false登录</returns>
    Public Function IsOnLine() As Boolean Implements IBaseLockBLL.IsOnLine
        ' The error-code check runs before the validity check, so that code overrides any valid
        ' product.
        If Me.IsAccountKicking() Then
            Return False
        End If
        Return Me.IsExistOneSingleLock()
    End Function

    ''' <summary>登录默认</summary>
    Public Function LoginDefaulte() As Boolean Implements IBaseLockBLL.LoginDefaulte

        Return IsExistOneSingleLock()
    End Function
    ''' <summary>权限截取</summary>
    Public Function PermissionMajorType() As Dictionary(Of String, String) Implements IBaseLockBLL.PermissionMajorType
        ' The dictionary is built fresh on each call. If an exception stops the loop, the entries
        ' added so far are still returned.
        Dim mReturnDictionary As New Dictionary(Of String, String)()
        Try
            Dim isOpenCommon As Boolean = True
            For Each item In mAuthorizeDic
                If (isOpenCommon) Then
                    SingleLock.OpenCommonMod()
                End If
                ' Products whose check result is not 1 add nothing. For a valid product, the key
                ' and the value are both the same display name.
                If SingleLock.CheckValidRegInfoNew(item.Value.Trim(), 0) <> 1 Then
                    Continue For
                End If
                ' Keys in mAuthorizeDic are unique and each case adds a different name, so Add
                ' never sees a duplicate. Enum members not listed here add nothing.
                Select Case item.Key
                    Case SpecialtyProductEnum.土建
                        mReturnDictionary.Add("BIM土建", "BIM土建")
                        Exit Select
                    Case SpecialtyProductEnum.钢筋
                        mReturnDictionary.Add("BIM钢筋", "BIM钢筋")
                        Exit Select
                    Case SpecialtyProductEnum.安装
                        mReturnDictionary.Add("BIM安装", "BIM安装")
                        Exit Select
                    Case SpecialtyProductEnum.传统翻模
                        mReturnDictionary.Add("传统翻模", "传统翻模")
                        Exit Select
                    Case SpecialtyProductEnum.图形安装
                        mReturnDictionary.Add("图形安装", "图形安装")
                        Exit Select

                    Case SpecialtyProductEnum.智能翻模
                        mReturnDictionary.Add("智能翻模", "智能翻模")
                        Exit Select
                    Case SpecialtyProductEnum.对量工具
                        mReturnDictionary.Add("对量工具", "对量工具")
                        Exit Select
                    Case SpecialtyProductEnum.正向设计
                        mReturnDictionary.Add("正向设计", "正向设计")
                        Exit Select
                    Case SpecialtyProductEnum.一体化设计
                        mReturnDictionary.Add("一体化设计", "一体化设计")
                        Exit Select
                    Case SpecialtyProductEnum.BIMPC
                        mReturnDictionary.Add("BIMPC", "BIMPC")
                        Exit Select
                    Case SpecialtyProductEnum.BIM工匠土建
                        mReturnDictionary.Add("BIM工匠土建", "BIM工匠土建")
                        Exit Select
                    Case SpecialtyProductEnum.BIM工匠安装
                        mReturnDictionary.Add("BIM工匠安装", "BIM工匠安装")
                        Exit Select
                    Case SpecialtyProductEnum.BIM工匠桥梁
                        mReturnDictionary.Add("BIM工匠桥梁", "BIM工匠桥梁")
                        Exit Select
                    Case SpecialtyProductEnum.BIM工匠机场
                        mReturnDictionary.Add("BIM工匠机场", "BIM工匠机场")
                        Exit Select
                    Case SpecialtyProductEnum.BIM工匠图纸管理
                        mReturnDictionary.Add("BIM工匠图纸管理", "BIM工匠图纸管理")
                        Exit Select
                    Case SpecialtyProductEnum.BIM速算
                        mReturnDictionary.Add("BIM速算", "BIM速算")
                        Exit Select
                    Case SpecialtyProductEnum.BIM钢筋大师
                        mReturnDictionary.Add("BIM钢筋大师", "BIM钢筋大师")
                        Exit Select
                    Case SpecialtyProductEnum.BIM钢筋下料
                        mReturnDictionary.Add("BIM钢筋下料", "BIM钢筋下料")
                        Exit Select
                End Select
            Next
        Catch ex As Exception
            Err(LoockToolTyp, "PermissionMajorType", ex.Message)
        End Try
        Return mReturnDictionary
    End Function

    ''' <summary>
    ''' Uses the same test as LoginDefaulte: True when at least one authorised product validates.
    ''' </summary>
    Public Function UserIsOverdue(isHintMsg As Boolean) As Boolean Implements IBaseLockBLL.UserIsOverdue
        Return IsExistOneSingleLock()
    End Function


    Public Function UserLoginOut(Optional isDeleToken As Boolean = False) As Boolean Implements IBaseLockBLL.UserLoginOut
        Try
            ' The token is deleted before the dongle check, so the deletion happens even when no
            ' dongle is present.
            If (isDeleToken) Then
                DeleteTokenID()
            End If
            If (SingleLock.CheckDogExist() = 1) Then
                ' The session is logged out only when CheckDogExist returns 1. Exceptions are
                ' passed to Err.
                SingleLock.UserLoginOut()

            End If
        Catch ex As Exception
            Err(LoockToolTyp, "UserLoginOut", ex.Message)
        End Try
        ' Always False, even after a successful logout.
        Return False
    End Function
    ''' <summary>
    ''' A product missing from mAuthorizeDic returns (False, default failure message) without
    ''' calling the dongle. If an exception is thrown, bl stays False and its message replaces the
    ''' text.
    ''' </summary>
    Public Function IsCheckMajor(ByVal product As SpecialtyProductEnum) As Tuple(Of Boolean, String) Implements IBaseLockBLL.IsCheckMajor
        Dim bl As Boolean = False
        Dim msg As String = "验证失败"
        Try
            If mAuthorizeDic.ContainsKey(product) Then
                SingleLock.OpenCommonMod()
                bl = SingleLock.CheckValidRegInfoNew(mAuthorizeDic(product), 0) = 1
                If bl Then
                    msg = "验证成功"
                End If
            End If
        Catch ex As Exception
            msg = ex.Message
        End Try
        Return New Tuple(Of Boolean, String)(bl, msg)
    End Function
    ''' <summary>
    ''' 用户登录
    ''' </summary>
    Public Function UserLogin(ParamArray params() As Object) As Tuple(Of Boolean, String) Implements IBaseLockBLL.UserLogin
        ' The default is True, so a call with no arguments clears the token. Only params(0) is
        ' read. TryParse sets False when parsing fails, so "True" clears the token, while "false",
        ' "abc" or Nothing keep it.
        Dim isDeleToken As Boolean = True
        For i = 0 To params.Length - 1
            If (i = 0) Then
                Boolean.TryParse(params(i), isDeleToken)
            End If
        Next
        If (isDeleToken) Then
            ' Clearing is done by saving an empty token for this tool type.
            SaveTokenID(LoockToolTyp, "")
        End If
        ' Always False. The only effect is clearing the saved token when the first argument allows
        ' it.
        Return New Tuple(Of Boolean, String)(False, "硬件锁无需登录")
    End Function
    ''' <summary>
    ''' Result codes: 1 authorised, 2 not authorised, 4 area check failed (土建 only).
    ''' </summary>
    Public Function IsCheckMajorCalculate(specProduct As SpecialtyProductEnum, areaName As String) As Tuple(Of Integer, String) Implements IBaseLockBLL.IsCheckMajorCalculate
        ' Only 土建 has an area step; every other product goes straight to IsCheckMajor.
        If (specProduct = SpecialtyProductEnum.土建) Then
            ' The area step runs only when this check returns something other than 1; a result of
            ' 1 skips straight to the product check.
            If SingleLock.CheckValidRegInfo(70000) <> 1 Then
                SingleLock.OpenCommonMod()

                ' An area name not in AreaEnum falls back to code 0.
                Dim areaCode As Integer = 0
                If mDicAreaCode.ContainsKey(areaName) Then
                    areaCode = mDicAreaCode(areaName)
                End If
                ' Example: the area name "X" is not in AreaEnum, so CheckValidRegInfo(0) is
                ' called.
                Dim bl As Integer = SingleLock.CheckValidRegInfo(areaCode)

                ' Only 0 fails the area check. Any other result goes on to the product check.
                If bl = 0 Then
                    Return New Tuple(Of Integer, String)(4, "区域验证失败")
                End If
            End If
        End If
        ' Trace: if 土建 fails its area check, the result is (4, 区域验证失败). Otherwise (True, 验证成功)
        ' from IsCheckMajor becomes (1, 验证成功), and any False result becomes code 2 with its
        ' message.
        Dim mTuple = IsCheckMajor(specProduct)
        If (mTuple.Item1) Then
            Return New Tuple(Of Integer, String)(1, mTuple.Item2)
        End If
        Return New Tuple(Of Integer, String)(2, mTuple.Item2)
    End Function
End Class
