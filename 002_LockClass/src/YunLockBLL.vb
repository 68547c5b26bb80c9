' Implements the cloud lock behind IBaseLockBLL. A remote system API, shared by all instances
' through CommonBase, is combined with the local SingleLock module. Construction keeps only the
' verified authorisation codes and creates the shared API once. Login paths first obtain a token,
' either from a saved file or from a modal login form. They then fetch the user's login parameter
' and pass it to SingleLock.UserLoginByCode. Permission checks open SingleLock's common module and
' then test each stored code with CheckValidRegInfoNew, where a result of 1 means valid.
Imports FENLALIO
Imports FENLALIO.Model
Imports System.IO
Imports System.Security.AccessControl
Imports System.Windows.Forms
''' <summary>
''' Cloud-lock implementation whose shared system API is reached only through SysAPIObj and
''' GetUcSysAPI.
''' </summary>
Friend Class YunLockBLL
    Inherits CommonBase
    Implements IBaseLockBLL
    Private mIsCurrentEnd As Boolean = False
    Private mUrl As UrlTypeModel = Nothing
    ''' <summary>
    ''' Product-to-code map that replaces the base member. It holds only entries that passed
    ''' VerifyLockId, with their values trimmed, and every permission check reads from it.
    ''' </summary>
    Private Shadows ReadOnly mAuthorizeDic As New Dictionary(Of SpecialtyProductEnum, String)()
    ''' <param name="m">UrlTypeModel</param>
    Friend Sub New(ByVal m As BaseModel)
        mUrl = TryCast(m, UrlTypeModel)
        ' A model that is not a UrlTypeModel leaves mUrl Nothing and the dictionary empty, so
        ' every permission check later returns False or an empty result.
        If mUrl Is Nothing Then
            Return
        End If
        For Each item In mUrl.AuthorizeDic
            If VerifyLockId(item.Key, item.Value) Then
                mAuthorizeDic.Add(item.Key, item.Value.Trim())
            End If
        Next
        ' The shared API is created only by the first instance built with a valid model. Later
        ' instances reuse it even if their URL, ID or Key differ.
        If CommonBase.SharesysAPIObj IsNot Nothing Then
            Return
        End If
        CommonBase.SharesysAPIObj = New UcSysAPI(mUrl.Url, mUrl.ID, mUrl.Key)
    End Sub

    Public Overrides ReadOnly Property LoockToolTyp As LockToolTypesEnum
        Get
            Return LockToolTypesEnum.云锁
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
    ''' Typed as Object, so the calls made on it below are late-bound and are resolved only at run
    ''' time.
    ''' </summary>
    Public Overridable ReadOnly Property SysAPIObj As Object
        Get
            Return CommonBase.SharesysAPIObj
        End Get
    End Property

    ''' <summary>获取客户信息</summary>
    Public Function GetUserInfo() As Tuple(Of Object, String) Implements IBaseLockBLL.GetUserInfo
        ' Starts from the "empty value" message, which is returned together with a Nothing info
        ' object when no system API exists.
        Dim appInfo As ApplyInfo = Nothing
        Dim msg As String = "SysAPIObj 为空值"
        If SysAPIObj IsNot Nothing Then
            If SysAPIObj.IsNetworking Then
                Try
                    appInfo = SysAPIObj.GetBackUserApplyInfo(SysAPIObj.TokenID)
                    msg = "获取成功"
                Catch ex As Exception
                    msg = ex.Message
                    ErrCallerMemberName(LoockToolTyp, ex.Message, "GetUserInfo")
                End Try
            Else
                msg = "网络连接失败"
            End If
        End If
        Return New Tuple(Of Object, String)(appInfo, msg)
    End Function

    ''' <summary>
    ''' 用户在云锁内是否在线
    ''' </summary>
    ''' <returns>返回为True,在线,四个工具登录，返回为false重新登录</returns>
    Public Function IsOnLine() As Boolean Implements IBaseLockBLL.IsOnLine

        ' Any missing API or exception is reported as offline, which makes UserLogin show the
        ' login form again.
        Dim mSys As UcSysAPI = GetUcSysAPI()
        If mSys Is Nothing Then
            Return False
        End If
        Try
            Return mSys.UseOnLine()
        Catch ex As Exception
            Err(LoockToolTyp, "IsOnLine", ex.Message)
            Return False
        End Try
    End Function


    ''' <summary>登录默认</summary>
    Public Overridable Function LoginDefaulte() As Boolean Implements IBaseLockBLL.LoginDefaulte

        ' Expects a token file in the program folder with exactly two "|"-separated parts. For
        ' example, "abc|xyz" splits into 2 parts and "abc" becomes the token, while "abc" alone or
        ' "a|b|c" returns False.
        Dim strpath As String = GetPorgramFiles() & "TokenID.config"
        If File.Exists(strpath) AndAlso SysAPIObj IsNot Nothing Then
            Dim allText As String = File.ReadAllText(strpath)
            Dim splitText As String() = allText.Split("|"c)
            If splitText.Length <> 2 Then
                Return False
            End If
            SysAPIObj.TokenID = splitText(0)

            Dim appInfomodel As ApplyInfo = SysAPIObj.GetBackUserApplyInfo(SysAPIObj.TokenID)
            Dim isExitIC As Boolean = False
            If appInfomodel IsNot Nothing Then
                Dim strPZ As String = appInfomodel.LoginParameter
                ' The server's login parameter for this token decides the result. No returned info
                ' means False.
                isExitIC = SingleLock.UserLoginByCode(strPZ)

            End If
            Return isExitIC
        End If
        Return False
    End Function
    ''' <summary>权限截取</summary>
    Public Overridable Function PermissionMajorType() As Dictionary(Of String, String) Implements IBaseLockBLL.PermissionMajorType
        Dim mReturnDictionary As New Dictionary(Of String, String)()
        Try
            ' Without a detected dongle, the result is an empty dictionary and no codes are
            ' checked.
            If (Not SingleLock.CheckDogExist()) <> 0 Then
                Return mReturnDictionary
            End If
            Dim isOpenCommon As Boolean = True
            For Each item In mAuthorizeDic
                ' The common module is opened once, just before the first code is checked, and
                ' only if there is at least one code.
                If isOpenCommon Then
                    SingleLock.OpenCommonMod()
                    isOpenCommon = False
                End If
                ' Codes that do not validate to exactly 1 are skipped, so only licensed products
                ' appear in the result.
                If SingleLock.CheckValidRegInfoNew(item.Value.Trim(), 0) <> 1 Then
                    Continue For
                End If
                ' Each recognised product adds its display name as both key and value. Dictionary
                ' keys are unique and each case adds a different name, so Add cannot collide.
                ' Products with no case here add nothing.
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
            ' After an error, whatever products were added before it are still returned.
            Err(LoockToolTyp, "PermissionMajorType", ex.Message)
        End Try
        Return mReturnDictionary
    End Function

    Public Function UserIsOverdue(isHintMsg As Boolean) As Boolean Implements IBaseLockBLL.UserIsOverdue
        ' Expiry is judged only by whether at least one stored code still validates.
        Return IsExistOneSingleLock()
    End Function

    Public Function UserLoginOut(Optional isDeleToken As Boolean = False) As Boolean Implements IBaseLockBLL.UserLoginOut
        Try
            ' The saved token is deleted first, then the local lock is logged out, and finally the
            ' remote session.
            If isDeleToken Then
                Me.DeleteTokenID()
            End If
            SingleLock.UserLoginOut()
            Dim sys As UcSysAPI = GetUcSysAPI()
            Return sys?.UserLoginOut()
        Catch ex As Exception
            Err(LoockToolTyp, "UserLoginOut", ex.Message)
        End Try
        ' Reached only after an exception, which has been logged, so a failed logout still reports
        ' True.
        Return True
    End Function
    Public Function IsCheckMajor(ByVal product As SpecialtyProductEnum) As Tuple(Of Boolean, String) Implements IBaseLockBLL.IsCheckMajor
        Dim bl As Boolean = False
        Dim msg As String = "验证失败"
        Try
            ' A product with no stored code keeps the default failure message and never touches
            ' SingleLock.
            If mAuthorizeDic.ContainsKey(product) Then
                SingleLock.OpenCommonMod()
                bl = SingleLock.CheckValidRegInfoNew(mAuthorizeDic(product), 0) = 1
                If bl Then
                    msg = "验证成功"
                End If
            End If
        Catch ex As Exception
            ' On an exception the result stays False and the exception text becomes the message.
            msg = ex.Message
        End Try
        Return New Tuple(Of Boolean, String)(bl, msg)
    End Function

    Private Function GetUcSysAPI() As UcSysAPI
        If SysAPIObj Is Nothing Then
            Return Nothing
        End If
        Return TryCast(SysAPIObj, UcSysAPI)
    End Function
    ''' <summary>
    ''' 登录状态下只要有一个授权成功  使用成功都为True
    ''' </summary>
    Private Function IsExistOneSingleLock() As Boolean

        Try
            Dim isOpenCommon As Boolean = True
            For Each item In mAuthorizeDic
                If (isOpenCommon) Then
                    SingleLock.OpenCommonMod()
                    isOpenCommon = False
                End If
                ' Stops at the first code that validates to 1. An empty dictionary, or one where
                ' no code validates, gives False.
                If 1 = SingleLock.CheckValidRegInfoNew(item.Value, 0) Then
                    Return True
                End If

            Next
        Catch ex As Exception
            Err(LoockToolTyp, "IsExistOneSingleLock", ex.Message)
        End Try
        Return False
    End Function

    ' 用户登录
    Public Function UserLogin(ParamArray params() As Object) As Tuple(Of Boolean, String) Implements IBaseLockBLL.UserLogin
        ' Positional flags: params(0) sets isDeleToken and params(1) sets isSynchronizMach, and
        ' both default to True when absent. Boolean.TryParse sets its output to False when parsing
        ' fails, so UserLogin("yes") ends with isDeleToken False.
        Dim isDeleToken As Boolean = True
        Dim isSynchronizMach As Boolean = True
        For i = 0 To params.Length - 1
            If (i = 0) Then
                Boolean.TryParse(params(i), isDeleToken)
            ElseIf (i = 1) Then
                Boolean.TryParse(params(i), isSynchronizMach)
            End If
        Next

        ' A user who is already online returns success without showing the form or changing the
        ' saved token.
        If Me.IsOnLine() Then
            Return New Tuple(Of Boolean, String)(True, "用户已在线")
        End If
        If (isDeleToken) Then
            ' The saved token is cleared before the form opens, so a cancelled login leaves no
            ' stale token behind.
            SaveTokenID(LoockToolTyp, "")
        End If
        Dim loginDialog As New LoginForm(SysAPIObj)
        loginDialog.ShowDialog()
        ' Set after the dialog closes, whether the user logged in or cancelled.
        mIsCurrentEnd = True
        If Not loginDialog.IsResult Then
            Return New Tuple(Of Boolean, String)(False, "关闭登录")

        End If
        Dim appInfomodel As ApplyInfo = SysAPIObj.GetBackUserApplyInfo(SysAPIObj.TokenID)
        Dim strPZ As String = appInfomodel.LoginParameter
        ' The local lock is logged out before the code login, so the new login replaces any
        ' earlier local session.
        SingleLock.UserLoginOut()
        Dim isExitIC As Boolean = SingleLock.UserLoginByCode(strPZ)
        If isExitIC Then
            Return New Tuple(Of Boolean, String)(isExitIC, "登录成功")

        End If
        Return New Tuple(Of Boolean, String)(isExitIC, "云锁验证登录失败")

    End Function

    Public Function IsCheckMajorCalculate(specProduct As SpecialtyProductEnum, areaName As String) As Tuple(Of Integer, String) Implements IBaseLockBLL.IsCheckMajorCalculate
        ' Maps the major check to a code: success gives 1 and any failure gives 2, and the check's
        ' message is passed through unchanged.
        Dim mTuple = IsCheckMajor(specProduct)
        If (mTuple.Item1) Then
            Return New Tuple(Of Integer, String)(1, mTuple.Item2)
        End If
        Return New Tuple(Of Integer, String)(2, mTuple.Item2)

    End Function

End Class
