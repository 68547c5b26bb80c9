''' <summary>
''' Shows the current account's name, unit, expiry text and permission names, all taken from
''' WELSAVIOLockClass. Loading the form fills the view through LoadModel. The switch button logs
''' out, clears the permissions, hides the form and then asks for a new login result, which either
''' reloads the view or closes the form. Closing hands mResult to the caller as DialogResult.
''' </summary>
Public Class UserInfo
    ''' <summary>
    ''' Set by LoadModel to Yes when it finds account info and to No when it finds none, and to No
    ''' when login is closed. FormClosing
    ''' copies it into DialogResult.
    ''' </summary>
    Private mResult As DialogResult = DialogResult.No
    ''' <summary>
    ''' 是否显示切换账户按钮
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property VisibleUserBtn() As Boolean
        Get
            Return Button1.Visible
        End Get
        Set(ByVal value As Boolean)
            Button1.Visible = value
            If value Then
                ' The form is 36 pixels taller (316 against 280) while the switch button is
                ' visible.
                Me.Height = 316
            Else
                Me.Height = 280
            End If
        End Set
    End Property

    ''' <summary>
    ''' LoadModel reassigns this field to the dictionary the lock class returns, so a reference
    ''' taken earlier through PermissionMajorType keeps pointing at the previous dictionary.
    ''' </summary>
    Private _permissionMajorType As New Dictionary(Of String, String)
    Public ReadOnly Property PermissionMajorType As Dictionary(Of String, String)
        Get
            Return _permissionMajorType
        End Get
    End Property

    Private Sub UserInfo_Load(sender As Object, e As EventArgs) Handles Me.Load
        LoadModel()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim izLogiOut = WELSAVIOLockClass.UserLoginOut()
        ' Clearing first drops the old account's entries before the new login is attempted.
        _permissionMajorType.Clear()
        Me.Hide()
        ' Repeats only for 已过期, whose case has no body, so an expired result asks for login again.
        Do
            Select Case WELSAVIOLockClass.UserLoginResult()
                ' Any answered login, success or failure, rebuilds the view from whatever account
                ' info the lock class now returns.
                Case LoginInfoEnum.登录成功, LoginInfoEnum.登录失败, LoginInfoEnum.云锁验证登录失败, LoginInfoEnum.用户已在线
                    LoadModel()
                    Me.Show()
                    Exit Do
                Case LoginInfoEnum.未过期
                    LoadModel()
                    Me.Show()
                    Exit Do
                ' mResult is set to No before closing, so FormClosing passes No to the caller.
                Case LoginInfoEnum.关闭登录
                    mResult = DialogResult.No
                    Me.Close()
                    Exit Do
                Case LoginInfoEnum.已过期

                ' Any other result, such as 未知, shows the form again without reloading it.
                Case Else
                    Me.Show()
                    Exit Do
            End Select
        Loop
    End Sub

    ''' <summary>
    ''' Clears the expiry label and the permission labels, then refills them; mResult becomes Yes
    ''' only when account info exists.
    ''' </summary>
    Private Sub LoadModel()
        lbExpirationTime.Text = ""
        FlowLayoutPanel1.Controls.Clear()
        Dim user = WELSAVIOLockClass.GetApplyInfo
        If user IsNot Nothing Then
            mResult = DialogResult.Yes
            lbUser.Text = user?.UserName
            lbUserName.Text = user?.UserName
            lbUnit.Text = user?.UnitName
            lbPhone.Text = user?.UserName
        Else
            mResult = DialogResult.No
            lbUser.Text = String.Empty
            lbUserName.Text = String.Empty
            lbUnit.Text = String.Empty
            lbPhone.Text = String.Empty
        End If

        _permissionMajorType = WELSAVIOLockClass.PermissionMajorType()
        ' An empty permission map shows as expired without rights, and the loop below then adds no
        ' labels.
        If _permissionMajorType.Count = 0 Then
            lbExpirationTime.Text = "已到期无权限"
        End If

        For Each kvp As KeyValuePair(Of String, String) In _permissionMajorType
            ' A value that differs from its key is taken as expiry text; if several differ, the
            ' last one in iteration order stays on the label.
            If kvp.Key <> kvp.Value Then '例如：硬件锁到期时间2023-98-9
                lbExpirationTime.Text = kvp.Value
            End If
            ' Every key gets a label, whether or not it carried an expiry value.
            FlowLayoutPanel1.Controls.Add(CreateLable(kvp.Key))
        Next
    End Sub

    ''' <summary>
    ''' Builds a transparent, popup-style label for one permission name.
    ''' </summary>
    Private Function CreateLable(txt As String)
        Dim label = New Label
        label.Text = txt
        label.BackColor = Color.Transparent
        label.FlatStyle = FlatStyle.Popup
        Return label
    End Function

    Private Sub UserInfo_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyClass.FormClosing
        Me.DialogResult = mResult
    End Sub
End Class
