' Fills an about dialog on load: assembly details go straight into labels, then a version record
' is downloaded and two fields are picked out of it for the latest-version and release-date
' labels. The download runs on the load path, so the dialog waits for it before showing. Two link
' labels hand a URI to the shell, each catching its own failure and showing a message instead.
Partial Public NotInheritable Class HelpBox

    Private Sub HelpBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' 将窗体的标题设置为应用程序的标题
        Dim strAppTitle As String
        If My.Application.Info.Title <> "" Then
            strAppTitle = My.Application.Info.Title
        Else
            strAppTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = String.Format("关于 {0}", strAppTitle)

        ' 初始化各种显示为程序集信息的标签
        '  对于应用程序的程序集信息，请通过选择“项目 => 应用程序属性...”菜单然后单击“程序集信息”按钮来设定。
        '  也可以从手动编辑 My Project\Application.Application 文件
        Me.LabelProductName.Text = "产品名称:" & My.Application.Info.ProductName
        Me.LabelVersion.Text = String.Format("当前版本: {0}", My.Application.Info.Version.ToString)
        Me.LabelCopyright.Text = "软件公司:" & My.Application.Info.Copyright
        Me.LabelCompanyName.Text = "开发公司:" & My.Application.Info.CompanyName

        ' A failed download returns a fixed message string instead of throwing, and since it
        ' matches no key, both lookups below then yield empty values.
        Dim data As String = GetBackJsonData()
        Me.LabelNewVersion.Text = "最新版本:" & GetInfoValue(data, "Version")
        Me.LabeDate.Text = "发布日期:" & GetInfoValue(data, "Date")
    End Sub

    Private Function GetInfoValue(softVersion As String, strName As String) As String
        Dim result As String = ""
        ' Parses the flat record by stripping outer braces, splitting on commas, then splitting
        ' each pair on its colon and trimming spaces and double quotes; for
        ' {"Version":"2.1","Date":"x"} and strName Version, the first pair gives Version and 2.1.
        ' The first matching key wins, and an absent key returns an empty string.
        Dim dispose As String() = softVersion.Trim().Trim("{"c, "}"c).Split(","c)
        For Each item In dispose
            Dim temp As String() = item.Split(":"c)
            If temp(0).Trim().Trim(Chr(34)) = strName Then
                result = temp(1).Trim().Trim(Chr(34))
                Exit For
            End If
        Next
        Return result
    End Function

    Private Function GetBackJsonData() As String
        Try
            Dim strURL = "http://www.updates.example//version/ElteNex.txt" '网络接口
            Dim myReq As System.Net.HttpWebRequest = System.Net.WebRequest.Create(strURL)
            ' Turns off the 100-continue handshake and Nagle batching for this endpoint; setting
            ' Proxy to Nothing sends the request directly.
            myReq.ServicePoint.Expect100Continue = False
            myReq.ServicePoint.UseNagleAlgorithm = False
            myReq.AllowWriteStreamBuffering = False
            myReq.Proxy = Nothing
            Using responseObj As System.Net.WebResponse = myReq.GetResponse
                Dim stream As IO.Stream = responseObj.GetResponseStream()
                Dim sr As New System.IO.StreamReader(stream, System.Text.Encoding.UTF8)
                Dim strResp As String = sr.ReadToEnd()
                sr.Close()
                stream.Close()
                responseObj.Close()
                myReq.Abort() : myReq = Nothing
                Return strResp
            End Using
        Catch ex As Exception
            ' Any failure in connecting or reading shows this message during form load.
            MsgBox("网络连接异常", MsgBoxStyle.OkOnly, "关于")
            Return "获取失败"
        End Try
    End Function

    Private Sub OKButton_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    Private Sub LinkLabel2_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        Try
            ' Only exceptions from Process.Start are caught, such as no handler being registered
            ' for the scheme.
            System.Diagnostics.Process.Start("tencent://message/?uin=100000001&Site=问题反馈&Menu=yes")
        Catch ex As Exception
            MessageBox.Show("无法打开指定的QQ！", "关于", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub LinkLabel1_LinkClicked_1(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            Dim myURL As String
            myURL = "mailto:support@service.example?subject=AZPileStaightFill/问题反馈&body=请尽量详细的输入您遇到的问题："
            Process.Start(myURL)
        Catch ex As Exception
            MessageBox.Show("无法打开指定的邮箱！")
        End Try

    End Sub

End Class
