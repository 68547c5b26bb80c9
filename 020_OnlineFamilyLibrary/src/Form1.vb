' Debug builds only: Button3 logs a member in, then opens the family library window with the
' system API's token and user name.
#If DEBUG Then
Imports LockClass
#End If

Public Class Form1

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
#If DEBUG Then
        Call MemberLoginClass.MemberLogin()

        Dim obj = WELSAVIOLockClass.SysAPIObj()
        ' TryCast gives Nothing instead of throwing on a wrong type, so that case ends as a login
        ' failure.
        Dim api = TryCast(obj, FENLALIO.UcSysAPI)

        If api Is Nothing Then
            MsgBox("登录失败", vbOKOnly, "提示")
            Exit Sub
        End If

        Dim frm As New OnlineFamilyLibraryFrm()
        If api IsNot Nothing Then
            Dim strUserName As String = api.GetUserName()
            If (frm.InitData(api.TokenID, strUserName)) Then
                frm.Show(Control.FromHandle(Me.Handle))
            Else
                frm.Dispose()
            End If
        End If

#End If

    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click

    End Sub
End Class
