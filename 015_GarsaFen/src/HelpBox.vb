Imports System.IO
Imports System.Reflection

Public NotInheritable Class HelpBox
    Private Sub HelpBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' 设置窗体的标题
        Dim applicationTitle As String
        ' An empty Title falls back to the assembly name without its extension, so the caption
        ' never ends up as just "关于".
        If My.Application.Info.Title <> "" Then
            applicationTitle = My.Application.Info.Title
        Else
            applicationTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = String.Format("关于{0}", applicationTitle)
        ' 将版权信息添加到拆分视图右侧的框
        Me.LabelProductName.Text = My.Application.Info.ProductName

        ' This is the file version stamped on the file on disk, which can differ from the assembly
        ' version.
        Dim fileversion As String = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).FileVersion
        Me.LabelVersion.Text = String.Format("版本 {0}", fileversion)
        Me.LabelCopyright.Text = My.Application.Info.Copyright
        Me.LabelCompanyName.Text = My.Application.Info.CompanyName
        Me.TextBoxDescription.Text = My.Application.Info.Description

        ' The trailing backslash lets file names be appended directly; File.ReadAllText throws if
        ' publishdate.ini is absent, and the rest of this handler then does not run.
        Dim dir As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) & "\"
        Dim date1 As String = "发布日期：" & File.ReadAllText(dir & "publishdate.ini")
        Me.LabeDate.Text = date1

        Dim dbc As New SqlDB.DbClass
        dbc.DbLogin(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) & "\data\default\MainDB.cxt", "YOUR_DB_PASSWORD") '操作主数据库

        '获取数据库版本
        Dim strsql1 As String = "select * from prj_project"
        Dim ds2 As New DataSet
        ' "0" is shown when the query yields no DataSet, no tables or an empty table.
        Dim versionStr = "0"
        dbc.QueryInterfacePara(strsql1, ds2, "")
        If Not ds2 Is Nothing AndAlso ds2.Tables.Count > 0 AndAlso ds2.Tables(0).Rows.Count > 0 Then
            ' Only the "no" column of the first row is used; any further rows are ignored.
            versionStr = ds2.Tables(0).Rows(0)("no").ToString
        End If

        Me.labelCxtVersion.Text = "数据库版本 " + versionStr
    End Sub

    Private Function GetBitMap() As Bitmap
        ' A relative path resolves against the current working directory, not the assembly's
        ' folder.
        Return New Bitmap(("WelcomePC\About.jpg"))
    End Function

    ''' <summary>
    ''' Returns the next line without its terminator, or Nothing only at end of stream with nothing
    ''' read; for example "ab\r\ncd" gives "ab", then "cd", then Nothing, while a bare "\n" gives
    ''' "".
    ''' </summary>
    Private Function GetAboutInfo(ByVal sr As IO.StreamReader) As String
        Dim sb As New Text.StringBuilder
        While True
            Dim i As Integer = sr.Read
            Select Case i
                Case -1
                    If sb.Length > 0 Then
                        Return sb.ToString
                    Else
                        Return Nothing
                    End If
                ' Keys.LineFeed (10) and Keys.Return (13) equal the character codes of LF and CR,
                ' so they match sr.Read values.
                Case Keys.LineFeed, Keys.Return
                    If i = Keys.Return AndAlso sr.Peek = Keys.LineFeed Then
                        ' 如果该行是以回车/换行符对结尾，将字符串流前移至换行符
                        sr.Read()
                    End If
                    Return sb.ToString
                Case Else
                    sb.Append(ChrW(i))
            End Select
        End While
    End Function

#Region " 事件处理程序 "

    ' 关闭窗体
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

#End Region

End Class
