' Implements the lock interface on top of a member account held in a UcSysAPI object. That object
' is shared through CommonBase's SharesysAPIObj and created once from the UrlTypeModel's Url, ID
' and Key. Login paths show FENLALIO's LoginForm, restore a saved token from TokenID.config, or
' replay stored credentials from the encrypted UnnecID.config. Most of these paths decide success
' by whether the account has a usable specialty. Permission and expiry checks map
' SpecialtyProductEnum values onto SpecialtyType IDs and ask UcSysAPI about each one. Many
' failures are logged through ErrCallerMemberName and returned as False or as a message instead of
' being thrown.
Imports System.IO
Imports FENLALIO
Imports FENLALIO.Model
Imports LockClass.BasicsDefClass

Friend Class MemberBLL
    Inherits CommonBase
    Implements IBaseLockBLL
    ''' <summary>
    ''' Starts False. LockDAL also clears it before every chained call.
    ''' </summary>
    Private mIsCurrentEnd As Boolean = False
    Private mUrl As UrlTypeModel = Nothing
    ''' <summary>
    ''' Replaced by the URL model's AuthorizeDic when a model is supplied; otherwise it stays an
    ''' empty dictionary.
    ''' </summary>
    Private mAuthorizeDic As Dictionary(Of SpecialtyProductEnum, String) = New Dictionary(Of SpecialtyProductEnum, String)
    ''' <summary>
    ''' Typed as Object, so members such as IsNetworking, TokenID and GetBackUserApplyInfo are bound
    ''' at run time, and a missing member throws when it is called.
    ''' </summary>
    Public Overridable ReadOnly Property SysAPIObj As Object
        Get
            Return SharesysAPIObj
        End Get
    End Property
    ''' <summary>
    ''' A non-UrlTypeModel argument leaves mUrl as Nothing and creates nothing. The shared API
    ''' object is created only when none exists yet, so later instances reuse the Url, ID and Key of
    ''' the first one.
    ''' </summary>
    Friend Sub New(m As BaseModel)
        mUrl = TryCast(m, UrlTypeModel)
        If mUrl IsNot Nothing Then
            mAuthorizeDic = mUrl.AuthorizeDic
            If (SharesysAPIObj Is Nothing) Then
                SharesysAPIObj = New UcSysAPI(mUrl.Url, mUrl.ID, mUrl.Key)
            End If
        End If
    End Sub

    Public ReadOnly Property LoockToolTyp As LockToolTypesEnum
        Get
            Return LockToolTypesEnum.会员账户锁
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
    ''' The message tells which path ran: no API object, no network, success, or the exception text.
    ''' The info is Nothing unless the fetch succeeded, which is what LockDAL tests in order to stop
    ''' the chain.
    ''' </summary>
    Public Function GetUserInfo() As Tuple(Of Object, String) Implements IBaseLockBLL.GetUserInfo
        Dim rev As ApplyInfo = Nothing
        Dim msg As String = "SysAPIObj 为空值"
        If SysAPIObj IsNot Nothing Then
            If SysAPIObj.IsNetworking Then
                Try
                    rev = SysAPIObj.GetBackUserApplyInfo(SysAPIObj.TokenID)
                    msg = "获取成功"
                Catch ex As Exception
                    msg = ex.Message
                    ErrCallerMemberName(LoockToolTyp, ex.Message, "GetUserInfo")
                End Try
            Else
                msg = "网络连接失败"
            End If
        End If
        Return New Tuple(Of Object, String)(rev, msg)
    End Function

    Public Function IsOnLine() As Boolean Implements IBaseLockBLL.IsOnLine
        ' A missing API object or any exception, which is also logged, is reported as offline.
        Dim m = GetUcSysAPI()
        If m Is Nothing Then
            Return False
        End If
        Try
            Return m.UseOnLine()
        Catch ex As Exception
            ErrCallerMemberName(LoockToolTyp, ex.Message, "IsOnLine")
        End Try
        Return False
    End Function

#Region "生态账户免 登 录 UC免登录，客户主动关闭登录窗口的情况，还可能需要自动登录，于是需要验证是否有免登录文件 "
    ''' <summary>
    ''' (1)如果有免登录文件，则直接登录UC账号，但UC账号可能不是关闭登录窗时的账号;验证Unnecessary=1
    ''' (2),如果没有免登录文件，则弹出登录窗口;验证Unnecessary=0
    ''' </summary>
    ''' <returns></returns>
    Friend Function LoginUnnecessary() As Tuple(Of Boolean, String)
        ' The path is built from the assembly file itself; the "\.." segment steps out of the file
        ' name to its folder.
        Dim fileName = System.Reflection.Assembly.GetExecutingAssembly().Location & "\..\UnnecID.config"
        Dim isDlg = True
        Dim m = GetUcSysAPI()
        If m Is Nothing Then
            Return New Tuple(Of Boolean, String)(False, "免登录失败，UcSysAPI为空")
        End If
        Dim pMsg As String = String.Empty
        If File.Exists(fileName) Then
            Dim encrypt As String = File.ReadAllText(fileName)
            encrypt = DEncrypt.Decrypt(encrypt)
            ' The decrypted text is split on Σ as flag, user and password. Fewer than two parts
            ' ends the method with a failure. Example: "1ΣuserΣpwd" gives three parts and triggers
            ' the silent login, while "0Σ" gives two parts and falls through to the dialog.
            Dim parts As String() = encrypt.Split("Σ"c)
            If parts.Length < 2 Then
                Return New Tuple(Of Boolean, String)(False, "免登录失败，账号密码不全")
            End If
            Dim unnecessary As String = parts(0)
            ' Only flag "1" with exactly three parts logs in without the dialog. Any other flag or
            ' part count leaves isDlg True.
            If unnecessary = "1" AndAlso parts.Length = 3 Then
                Dim userName As String = parts(1)
                Dim pwd As String = parts(2)
                ' A rejected stored login returns at once and does not fall back to the dialog.
                If m.IsLoginResult(userName, pwd, pMsg) = False Then
                    Return New Tuple(Of Boolean, String)(False, "登录失败")
                End If
                isDlg = False
            End If
        End If
        If isDlg Then
            Dim frm As Global.FENLALIO.LoginForm = New Global.FENLALIO.LoginForm(SysAPIObj)
            frm.IsShowUnnecessary = True
            frm.ShowDialog()
            If frm.IsResult = False Then Return New Tuple(Of Boolean, String)(False, "关闭登录")
            ' Writes flag 1 followed by UnnecessaryMsg when the form produced one, or "0Σ" when it
            ' did not. The next LoginUnnecessary call reads that flag to decide whether to skip
            ' the dialog, and each successful dialog login overwrites the file.
            Dim cont = String.Format("{0}Σ{1}", If(String.IsNullOrEmpty(frm.UnnecessaryMsg), 0, 1), frm.UnnecessaryMsg)
            cont = DEncrypt.Encrypt(cont)
            File.WriteAllText(fileName, cont)
        End If
        ' Logging in is not enough on its own: the result is True only when the account also has a
        ' usable specialty; otherwise the message reports expiry.
        Dim rev = IsExistOneSingleLock()
        If rev Then
            Return New Tuple(Of Boolean, String)(rev, "登录成功")
        Else
            Return New Tuple(Of Boolean, String)(rev, "已过期")
        End If
    End Function

    ''' <summary>
    ''' 客户主动登录UC账号
    ''' </summary>
    ''' <returns></returns>
    Friend Function LoginUnnecessaryDialog() As Tuple(Of Boolean, String)
        ' Uses the same file and save format as LoginUnnecessary, but never reads the file first
        ' and always shows the dialog.
        Dim fileName = System.Reflection.Assembly.GetExecutingAssembly().Location & "\..\UnnecID.config"
        Dim frm = New Global.FENLALIO.LoginForm(SysAPIObj)
        frm.IsShowUnnecessary = True
        frm.ShowDialog()
        If frm.IsResult = False Then Return New Tuple(Of Boolean, String)(False, "关闭登录")
        Dim cont = String.Format("{0}Σ{1}", If(String.IsNullOrEmpty(frm.UnnecessaryMsg), 0, 1), frm.UnnecessaryMsg)
        cont = DEncrypt.Encrypt(cont)
        File.WriteAllText(fileName, cont)
        Dim rev = IsExistOneSingleLock()
        If rev Then
            Return New Tuple(Of Boolean, String)(rev, "登录成功")
        Else
            Return New Tuple(Of Boolean, String)(rev, "已过期")
        End If
    End Function
#End Region

    ''' <summary>
    ''' Direct credential login. Unlike the parameterless overload it does not check specialties,
    ''' and the message from IsLoginResult is discarded.
    ''' </summary>
    Friend Function LoginDefaulte(userName As String, pwd As String) As Boolean
        Dim m = GetUcSysAPI()
        If m Is Nothing Then
            Return False
        End If
        Dim msg As String = String.Empty
        Return m.IsLoginResult(userName, pwd, msg)
    End Function

    Public Overridable Function LoginDefaulte() As Boolean Implements IBaseLockBLL.LoginDefaulte
        ' Restores a saved token. The file text must split on '|' into exactly two parts, and only
        ' the first part becomes TokenID. The result is then whatever IsHasUsableSpecialty returns
        ' for that token. A missing file or API object returns False.
        Dim path As String = GetPorgramFiles() & "TokenID.config"
        If File.Exists(path) AndAlso SysAPIObj IsNot Nothing Then
            Dim encrypt As String = File.ReadAllText(path)
            Dim ss As String() = encrypt.Split("|"c)
            If ss.Length <> 2 Then
                Return False
            Else
                SysAPIObj.TokenID = ss(0)
                Dim rev As Boolean = SysAPIObj.IsHasUsableSpecialty()
                Return rev
            End If
        End If
        Return False
    End Function

    Public Overridable Function PermissionMajorType() As Dictionary(Of String, String) Implements IBaseLockBLL.PermissionMajorType
        Dim rev As Dictionary(Of String, String) = New Dictionary(Of String, String)()
        Try
            Dim isTwo As Boolean = True
            Dim m = GetUcSysAPI()
            ' An exception anywhere, including one from a missing API object, is logged, and the
            ' entries gathered so far are returned.
            Dim specialtyList As List(Of FENLALIO.Model.SpecialtyInfo) = m.GetSpecialtyList()
            If specialtyList Is Nothing Then Return rev
            For Each item As FENLALIO.Model.SpecialtyInfo In specialtyList
                ' Keeps only specialties for which IsSpecialtyOverdue returns True, the same
                ' result IsCheckMajor treats as success. Each kept entry is keyed by its display
                ' name, with OverdueTime as the value.
                If m.IsSpecialtyOverdue(item.SpecialtyID, specialtyList) = False Then Continue For
                Dim mspecialtyType As String = item.SpecialtyID
                ' IDs outside these cases are ignored. Two items with the same ID make Add throw,
                ' which ends the loop through the Catch and returns a partial dictionary.
                Select Case mspecialtyType
                    Case SpecialtyType.土建
                        rev.Add("BIM土建", item.OverdueTime)
                    Case SpecialtyType.钢筋
                        rev.Add("BIM钢筋", item.OverdueTime)
                    Case SpecialtyType.安装
                        rev.Add("BIM安装", item.OverdueTime)
                    Case SpecialtyType.传统翻模
                        rev.Add("传统翻模", item.OverdueTime)
                    Case SpecialtyType.图形安装
                        rev.Add("图形安装", item.OverdueTime)
                    Case SpecialtyType.BIM工匠土建
                        rev.Add("BIM工匠土建", item.OverdueTime)
                    Case SpecialtyType.BIM工匠安装
                        rev.Add("BIM工匠安装", item.OverdueTime)
                    Case SpecialtyType.BIM工匠桥梁
                        rev.Add("BIM工匠桥梁", item.OverdueTime)
                    Case SpecialtyType.BIM工匠机场
                        rev.Add("BIM工匠机场", item.OverdueTime)
                    Case SpecialtyType.BIM工匠图纸管理
                        rev.Add("BIM工匠图纸管理", item.OverdueTime)
                    Case SpecialtyType.BIM速算
                        rev.Add("BIM速算", item.OverdueTime)
                    Case SpecialtyType.BIM钢筋大师
                        rev.Add("BIM钢筋大师", item.OverdueTime)
                    Case SpecialtyType.BIM钢筋下料
                        rev.Add("BIM钢筋下料", item.OverdueTime)
                End Select
            Next
        Catch ex As Exception
            ErrCallerMemberName(LoockToolTyp, ex.Message, "PermissionMajorType")
        End Try

        Return rev
    End Function

    Public Function UserIsOverdue(isHintMsg As Boolean) As Boolean Implements IBaseLockBLL.UserIsOverdue
        ' Returns the same usable-specialty check used after login, with False on any failure.
        Return IsExistOneSingleLock()
    End Function

    Public Function UserLoginOut(Optional isDeleToken As Boolean = False) As Boolean Implements IBaseLockBLL.UserLoginOut
        Try
            ' The token deletion runs before the logout call, so it still happens when the logout
            ' throws.
            If isDeleToken Then
                DeleteTokenID()
            End If
            Return GetUcSysAPI().UserLoginOut()
        Catch ex As Exception
            ' Even after an exception the method returns True, so LockDAL stops its chain here
            ' just as on a successful logout.
            ErrCallerMemberName(LoockToolTyp, ex.Message, "UserLoginOut")
        End Try
        Return True
    End Function

    Public Function IsCheckMajor(product As SpecialtyProductEnum) As Tuple(Of Boolean, String) Implements IBaseLockBLL.IsCheckMajor
        Dim rev As Boolean = False
        Dim msg = "验证失败"
        Try
            ' 不同的验证
            Dim m = GetUcSysAPI()
            ' Each enum case maps to the SpecialtyType of the same name. A product outside these
            ' cases leaves rev False with the default failure message. Exceptions become the
            ' message and are not logged.
            Select Case product
                Case SpecialtyProductEnum.土建
                    rev = m.IsSpecialtyOverdue(SpecialtyType.土建)
                Case SpecialtyProductEnum.钢筋
                    rev = m.IsSpecialtyOverdue(SpecialtyType.钢筋)
                Case SpecialtyProductEnum.安装
                    rev = m.IsSpecialtyOverdue(SpecialtyType.安装)
                Case SpecialtyProductEnum.传统翻模
                    rev = m.IsSpecialtyOverdue(SpecialtyType.传统翻模)
                Case SpecialtyProductEnum.图形安装
                    rev = m.IsSpecialtyOverdue(SpecialtyType.图形安装)
                Case SpecialtyProductEnum.BIM工匠土建
                    rev = m.IsSpecialtyOverdue(SpecialtyType.BIM工匠土建)
                Case SpecialtyProductEnum.BIM工匠安装
                    rev = m.IsSpecialtyOverdue(SpecialtyType.BIM工匠安装)
                Case SpecialtyProductEnum.BIM工匠桥梁
                    rev = m.IsSpecialtyOverdue(SpecialtyType.BIM工匠桥梁)
                Case SpecialtyProductEnum.BIM工匠机场
                    rev = m.IsSpecialtyOverdue(SpecialtyType.BIM工匠机场)
                Case SpecialtyProductEnum.BIM工匠图纸管理
                    rev = m.IsSpecialtyOverdue(SpecialtyType.BIM工匠图纸管理)
                Case SpecialtyProductEnum.BIM速算
                    rev = m.IsSpecialtyOverdue(SpecialtyType.BIM速算)
                Case SpecialtyProductEnum.BIM钢筋大师
                    rev = m.IsSpecialtyOverdue(SpecialtyType.BIM钢筋大师)
                Case SpecialtyProductEnum.BIM钢筋下料
                    rev = m.IsSpecialtyOverdue(SpecialtyType.BIM钢筋下料)
            End Select
            If rev Then
                msg = "验证成功"
            End If
        Catch ex As Exception
            msg = ex.Message
        End Try

        Return New Tuple(Of Boolean, String)(rev, msg)
    End Function

    Private Function GetUcSysAPI() As UcSysAPI
        ' Returns Nothing both when no API object exists and when the object is not a UcSysAPI.
        If SysAPIObj Is Nothing Then Return Nothing
        Return TryCast(SysAPIObj, UcSysAPI)
    End Function

    ''' <summary>
    ''' Any failure, including a missing API object, yields False; the exception is logged.
    ''' </summary>
    Private Function IsExistOneSingleLock() As Boolean
        Try
            Dim m = GetUcSysAPI()
            If m IsNot Nothing Then
                Return GetUcSysAPI().IsHasUsableSpecialty()
            End If
        Catch ex As Exception
            ErrCallerMemberName(LoockToolTyp, ex.Message, "IsExistOneSingleLock")
        End Try
        Return False
    End Function

    Public Function UserLogin(ParamArray params As Object()) As Tuple(Of Boolean, String) Implements IBaseLockBLL.UserLogin
        Dim isDeleToken = True '是否删除令牌
        Dim buySpecialty = False '是否购买

        ' Reads the optional flags by position: params(0) sets isDeleToken and params(1) sets
        ' buySpecialty. A failed TryParse writes False, not the default. Example: {"True"} gives
        ' isDeleToken True and buySpecialty False, while {Nothing} gives CStr "" and so
        ' isDeleToken False.
        For index = 0 To params.Length - 1
            If index = 0 Then
                Boolean.TryParse(CStr(params(index)), isDeleToken)
            Else
                If index = 1 Then
                    Boolean.TryParse(CStr(params(index)), buySpecialty)
                End If
            End If
        Next

        ' An account that is already online returns success at once, with no token clear, no
        ' dialog and no specialty check.
        If IsOnLine() Then
            Return New Tuple(Of Boolean, String)(True, "用户已在线")
        End If

        '先删除本地令牌
        If (isDeleToken) Then SaveTokenID(LoockToolTyp, "")

        ' The dialog must report success before any specialty check runs. Closing it returns
        ' failure without checking.
        Dim frm = New Global.FENLALIO.LoginForm(SysAPIObj)
        frm.ShowDialog()
        If frm.IsResult = False Then Return New Tuple(Of Boolean, String)(False, "关闭登录")

        Dim rev As Boolean = IsExistOneSingleLock()

        ' Only when buying was requested and no usable specialty exists is the payment page shown.
        ' The check is then repeated, so a purchase made in that window can turn the result into
        ' success.
        If buySpecialty Then
            If rev = False Then
                Dim oFrm As FENLALIO.WebBrowserFrm = New FENLALIO.WebBrowserFrm(CStr(SysAPIObj.GetPayPageHttpsUrl), "购买会员版")
                oFrm.ScriptErrorsSuppressed = True
                oFrm.OrderUrl = CStr(SysAPIObj.GetMyPayOrderHttpsUrl())
                oFrm.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
                Dim dlgRes As System.Windows.Forms.DialogResult = oFrm.ShowDialog()
                rev = IsExistOneSingleLock()
            End If
        End If
        If rev Then
            Return New Tuple(Of Boolean, String)(rev, "登录成功")
        Else
            Return New Tuple(Of Boolean, String)(rev, "已过期")
        End If
    End Function

    Public Function IsCheckMajorCalculate(specProduct As SpecialtyProductEnum, areaName As String) As Tuple(Of Integer, String) Implements IBaseLockBLL.IsCheckMajorCalculate
        'IsCheckMajor 这个函数的Item2只是一个信息值，不重要
        Dim resultCheck = IsCheckMajor(specProduct)
        ' Code 1 means the specialty check passed and 2 means it failed; LockDAL treats only 1 as
        ' success.
        If resultCheck.Item1 Then
            Return New Tuple(Of Integer, String)(1, resultCheck.Item2)
        Else
            Return New Tuple(Of Integer, String)(2, resultCheck.Item2)
        End If
    End Function

    ''' <summary>
    ''' Friend wrapper that exposes the private usable-specialty check to other classes in the
    ''' assembly.
    ''' </summary>
    Friend Function IsExistUseOneSingle() As Boolean
        Return IsExistOneSingleLock()
    End Function
End Class
