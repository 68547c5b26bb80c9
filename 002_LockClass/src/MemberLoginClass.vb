''' <summary>
''' Shared entry points that log in the member-account lock and build service API clients. Each
''' login path fetches the member lock from the LockDAL behind WELSAVIOLockClass.LockBLL by its enum
''' key, and then calls a different login routine on it. The API builders read the current URL model
''' from the same LockDAL. The cloud-rule API also requires the shared system API to already hold a
''' token.
''' </summary>
Public Class MemberLoginClass
    ''' <summary>
    ''' 自动登录,只保存了用户登录名
    ''' </summary>
    Public Shared Function MemberLogin() As Boolean
        Dim memberLock = TryCast(WELSAVIOLockClass.LockBLL, LockDAL).GetLockBll(LockToolTypesEnum.会员账户锁)
        ' Only the success flag of the (Boolean, message) tuple is returned, and the message is
        ' dropped.
        Return memberLock.UserLogin(False).Item1
    End Function
    ''' <summary>使用上次登录成功时自动保存的登录信息进行登录会员账户</summary>
    Public Shared Function MemberLoginDefaulteUID() As Boolean
        ' Assembly.Location is the module's file path, so "\.." climbs to its folder and the
        ' config file is looked up beside the module.
        Dim str As String = System.Reflection.Assembly.GetExecutingAssembly().Location & "\..\UID.config"
        If (System.IO.File.Exists(str)) Then
            Dim text As String = System.IO.File.ReadAllText(str)
            text = DEncrypt.Decrypt(text)
            ' The decrypted text must hold at least two Σ-separated parts: the first is the login
            ' name and the second is the password. Any extra parts are ignored.
            Dim userList As String() = text.Split("Σ"c)
            If (userList.Length < 2) Then
                Return False
            End If
            Dim Uid As String = userList(0)
            Dim pwd As String = userList(1)
            Dim memberIBLL As IBaseLockBLL = TryCast(WELSAVIOLockClass.LockBLL, LockDAL).GetLockBll(LockToolTypesEnum.会员账户锁)
            If (memberIBLL Is Nothing) Then
                Return False
            End If
            Dim memberLock As MemberBLL = TryCast(memberIBLL, MemberBLL)
            If (memberLock Is Nothing) Then
                Return False
            End If
            ' A successful credential login is not enough on its own. The final result comes from
            ' IsExistUseOneSingle, and a failed login falls through to False.
            If (memberLock.LoginDefaulte(Uid, pwd)) Then
                Return memberLock.IsExistUseOneSingle()
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' 使用缓存TokenId进行登录
    ''' </summary>
    Public Shared Function MemberLoginUnnecessary() As Tuple(Of Boolean, String)
        Dim memberIBLL = TryCast(WELSAVIOLockClass.LockBLL, LockDAL).GetLockBll(LockToolTypesEnum.会员账户锁)
        If memberIBLL Is Nothing Then
            Return New Tuple(Of Boolean, String)(False, "免登录失败，转换失败")
        End If
        Dim memberLock As MemberBLL = TryCast(memberIBLL, MemberBLL)
        If memberLock Is Nothing Then
            Return New Tuple(Of Boolean, String)(False, "免登录失败，转换失败为空")
        End If
        Return memberLock.LoginUnnecessary()
    End Function
    ''' <summary>
    ''' 使用缓存TokenId进行登录
    ''' </summary>
    Public Shared Function MemberLoginUnnecessaryDialog() As Tuple(Of Boolean, String)
        Dim memberIBLL = TryCast(WELSAVIOLockClass.LockBLL, LockDAL).GetLockBll(LockToolTypesEnum.会员账户锁)
        If memberIBLL Is Nothing Then
            Return New Tuple(Of Boolean, String)(False, "免登录失败，转换失败")
        End If
        Dim memberLock As MemberBLL = TryCast(memberIBLL, MemberBLL)
        If memberLock Is Nothing Then
            Return New Tuple(Of Boolean, String)(False, "免登录失败，转换失败为空")
        End If
        Return memberLock.LoginUnnecessaryDialog()
    End Function
    Public Shared Function GetYunRuleAPI() As FENLALIO.APICode.YunRuleAPI
        '这个扩展函数在云锁登录之后才能使用
        Dim sys As FENLALIO.UcSysAPI = TryCast(CommonBase.SharesysAPIObj, FENLALIO.UcSysAPI)
        ' Returns Nothing unless the shared system API is a UcSysAPI that already holds a token
        ' id.
        If sys Is Nothing OrElse Not sys.IsTokenID Then
            Return Nothing
        End If
        Dim mUrl As UrlTypeModel = TryCast(WELSAVIOLockClass.LockBLL, LockDAL).mCurrentUrlTypeModel
        Dim mYunAPI As New FENLALIO.APICode.YunRuleAPI(mUrl.YunRuleAPIUrl)
        ' The client is initialised with the current token together with the URL model's ID and
        ' Key before it is handed out.
        mYunAPI.CXUserCenter(sys.TokenID, mUrl.ID, mUrl.Key)
        Return mYunAPI
    End Function
    Public Shared Function GetOnlineFamilyLibraryAPI() As FENLALIO.OnlineFamilyLibraryAPI
        ' Unlike GetYunRuleAPI, this builder needs no login and no token; it only uses the URL
        ' from the current model.
        Dim mUrl As UrlTypeModel = TryCast(WELSAVIOLockClass.LockBLL, LockDAL).mCurrentUrlTypeModel
        Dim familyLibraryAPI As New FENLALIO.OnlineFamilyLibraryAPI(mUrl.OnlineFamilyLibraryUrl)
        Return familyLibraryAPI
    End Function
End Class
