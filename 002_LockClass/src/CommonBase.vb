Imports System.IO
Imports System.Runtime.CompilerServices

''' <summary>
''' What the lock kinds (SingleLockBLL 硬件锁, YunLockBLL 云锁, MemberBLL 会员账户锁) share: the one
''' account-server client (SharesysAPIObj, made by the first lock that needs it), the lock kind a lock
''' serves, the check of an authorisation entry read from UrlConfig.xml, the saved login token
''' (TokenID.config beside this assembly, "token|lock kind") and the error log. Written from the locks'
''' calls; the first commit lacks the class.
''' </summary>
Public Class CommonBase
    ''' <summary>the account server's client (a FENLALIO.UcSysAPI), shared by the cloud and member locks</summary>
    Public Shared Property SharesysAPIObj As Object

    ''' <summary>the lock kind this lock serves</summary>
    Public Overridable ReadOnly Property LoockToolTyp As LockToolTypesEnum
        Get
            Return LockToolTypesEnum.未知
        End Get
    End Property

    ''' <summary>
    ''' Whether an authorisation entry of the configuration can be checked: a known product with a
    ''' module code to ask the dongle about.
    ''' </summary>
    Protected Function VerifyLockId(ByVal product As SpecialtyProductEnum, ByVal lockId As String) As Boolean
        Return product <> SpecialtyProductEnum.未知 AndAlso Not String.IsNullOrWhiteSpace(lockId)
    End Function

    ''' <summary>the folder of this assembly, ending with a separator</summary>
    Friend Function GetPorgramFiles() As String
        Return Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location) & Path.DirectorySeparatorChar
    End Function

    ''' <summary>deletes the saved login token</summary>
    Public Sub DeleteTokenID()
        Dim tokenIDFilePath = GetPorgramFiles() & "TokenID.config"
        If File.Exists(tokenIDFilePath) Then
            File.Delete(tokenIDFilePath)
        End If
    End Sub

    ''' <summary>saves the login token with the lock kind it belongs to ("token|kind")</summary>
    Friend Sub SaveTokenID(ByVal lockType As LockToolTypesEnum, ByVal tokenID As String)
        File.WriteAllText(GetPorgramFiles() & "TokenID.config", String.Format("{0}|{1}", tokenID, CInt(lockType)))
    End Sub

    ''' <summary>logs an error of a lock's method</summary>
    Protected Sub Err(ByVal lockType As LockToolTypesEnum, ByVal funName As String, ByVal msg As String)
        LogClass.Writer(String.Format("【Error 日志】{0}.{1}: {2}", lockType, funName, msg))
    End Sub

    Protected Sub ErrCallerMemberName(ByVal lockType As LockToolTypesEnum, ByVal msg As String, <CallerMemberName> Optional ByVal memberName As String = "")
        Err(lockType, memberName, msg)
    End Sub
End Class
