' Shows a start-up picker that lists recently used projects from the sys_project table and lets
' the user open, create, delete, rename or copy a project. InitList fills ListProj and the Paths
' collection in step, so that list index i (from 1 up) and Paths(i) describe the same project,
' while entry 0 is the "open more" item. Each open path first checks FileIsOpen. It then reports
' back to the caller through DialogResult, reValue, projpathName and the shared ProjectPath. The
' rename, delete and copy handlers change sys_project and call InitList again to redraw the list.
Imports System.IO

Public Class FormBegin
    Public dbData As SqlDB.DbClass

    Public CadObj As CadLib.CadCore

    Private sSql As String

    ''' <summary>
    ''' A VB Collection is 1-based, so Paths(1) pairs with list item 1, the first project. The "open
    ''' more" item at index 0 has no path.
    ''' </summary>
    Private Paths As New Collection

    ' 1  打开工程
    ' 2  创建工程
    '3 上次关闭的工程
    Public reValue As Integer = 0
    Public projpathName As String = ""   '打开的工程全路径
    Private Sub FormBegin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call InitList()
    End Sub

    '初始化列表，第一项为“打开更多工程”，接下来是最近使用的不超过10个的工程
    Private Sub InitList()
        ' dbData is assigned by ProjClass.LoginPathDB before any query runs. Rows come newest
        ' first (id desc), and at most 10 are listed. If the query fails, the list keeps whatever
        ' it showed before.
        Dim trow As DataRow
        Dim tdst As DataSet
        ''  给dbData赋值
        ProjClass.LoginPathDB(dbData)

        sSql = "select * from sys_project order by id desc"

        tdst = Nothing
        dbData.SqlParameters.Clear()
        If dbData.QueryInterfacePara(sSql, tdst, "查询项目数据不成功") = False Then Exit Sub

        ListProj.Items.Clear()
        Paths.Clear()

        ListProj.Items.Add("打开更多工程...")

        ' Both branches add one Paths entry per list item. This pairing is what lets every handler
        ' index Paths with ListProj.SelectedIndex.
        If tdst.Tables(0).Rows.Count < 10 Then '小于10个，全部显示
            For Each trow In tdst.Tables(0).Rows
                ListProj.Items.Add(CStr(trow("name")))
                Paths.Add(trow("path"))
            Next
        Else '只显示10个
            Dim i As Integer = 0
            For Each trow In tdst.Tables(0).Rows
                ListProj.Items.Add(CStr(trow("name")))
                Paths.Add(trow("path"))
                i = i + 1
                If i >= 10 Then
                    Exit For
                End If
            Next
        End If

        '至此,列表内容加载完毕，指定加载之后的第一个选择项
        If ListProj.Items.Count > 1 Then
            ListProj.SelectedIndex = 1
        Else
            ListProj.SelectedIndex = 0
        End If

        trow = Nothing
        tdst = Nothing

        ''结束
    End Sub
    '确认按钮
    Private Sub ButtonYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonYes.Click
        ''打开工程

        ''执行步骤
        '1.没有选择，退出
        '2.第一项：列出对话框
        '3.其他，直接打开

        If ListProj.SelectedIndex = -1 Then '没有选择，退出
            Exit Sub
        End If

        ' ProjectPath keeps the trailing separator. For example, "D:\Proj\A\A.sdf" gives
        ' "D:\Proj\A\".
        If ListProj.SelectedIndex = 0 Then '第一项，列出对话框
            Dim dlgFile As New OpenFileDialog
            If Not Directory.Exists(System.Windows.Forms.Application.StartupPath & "\Project") Then
                Directory.CreateDirectory(System.Windows.Forms.Application.StartupPath & "\Project")
            End If
            dlgFile.InitialDirectory = System.Windows.Forms.Application.StartupPath & "\project" '默认目录
            dlgFile.Filter = "算量文件(*.sdf)|*.sdf" '筛选器，只能选择SDF文件
            dlgFile.DefaultExt = "sdf"
            dlgFile.Title = "打开工程"

            If dlgFile.ShowDialog = Windows.Forms.DialogResult.Cancel Then '选择取消
                Exit Sub
            End If

            ProjectPath = dlgFile.FileName.Substring(0, dlgFile.FileName.LastIndexOfAny("\/".ToCharArray()) + 1)
            projpathName = dlgFile.FileName

            ' The form only closes with OK when the chosen file is not in use by another open
            ' session. Otherwise it stays open so the user can pick again.
            If Not FileIsOpen(projpathName) Then
                Me.DialogResult = Windows.Forms.DialogResult.OK '这是把窗体设置为合适的DialogResult
                Me.Close() '关闭窗体
                reValue = 1
            Else
                MsgBox("本工程已打开", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "算量")

            End If

        Else '其余项，直接通过编号定位，能够定位到路径，再从路径截取

            ' The selected list index doubles as the 1-based Paths key, because index 0 never
            ' reaches this branch.
            ProjectPath = CStr(Paths(ListProj.SelectedIndex)).Substring(0, CStr(Paths(ListProj.SelectedIndex)).LastIndexOfAny("\/".ToCharArray()) + 1)
            projpathName = Paths(ListProj.SelectedIndex)
            If Not FileIsOpen(projpathName) Then
                Me.DialogResult = Windows.Forms.DialogResult.OK '这是把窗体设置为合适的DialogResult
                Me.Close() '关闭窗体
                reValue = 1

            Else
                MsgBox("本工程已打开", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "算量")
            End If

        End If

    End Sub

    ''' <summary>
    ''' Tests whether a project file is held open by renaming it aside and back. For "D:\P\A\A.sdf",
    ''' the file is renamed to "A1.sdf" and then back to "A.sdf". If the rename throws, the file is
    ''' treated as open (True). A missing file counts as not open (False). The extension in FilePath
    ''' is replaced by ".sdf" when the name is built.
    ''' </summary>
    Public Shared Function FileIsOpen(ByVal FilePath As String) As Boolean
        Dim sPathTemp As Integer
        Dim Index As Integer
        Dim sBetween As String
        Dim sAfter As String
        Dim PathDirectory As String

        PathDirectory = FilePath.Substring(0, FilePath.LastIndexOf("\"c))  '工程路径
        sPathTemp = FilePath.LastIndexOf("\"c) + 1
        Index = FilePath.LastIndexOf("."c)
        sBetween = FilePath.Substring(sPathTemp, Index - sPathTemp) & ".sdf"
        sAfter = FilePath.Substring(sPathTemp, Index - sPathTemp) & "1.sdf"


        Try
            If File.Exists((PathDirectory & "\" & sBetween)) Then
                My.Computer.FileSystem.RenameFile(PathDirectory & "\" & sBetween, sAfter)
            Else
                Return False
            End If

        Catch ex As Exception
            Return True
        End Try
        ' The file is renamed back only after the first rename succeeded. This leaves the project
        ' under its original name for the caller.
        My.Computer.FileSystem.RenameFile(PathDirectory & "\" & sAfter, sBetween)
        Return False

    End Function

    Private Sub ButtonNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNo.Click
        ' g_lastMainFile holds the project from the previous session. When it is set, the project
        ' database is logged in here, and reValue 3 tells the caller no file choice was made on
        ' this form.
        If g_lastMainFile <> "" Then '上次关闭时打开的工程还在，直接使用上次关闭时的
            g_Projectdb.DbLogin(g_lastMainFile, "<db-password>")

            ProjectPath = g_lastMainFile.Substring(0, g_lastMainFile.LastIndexOfAny("\/".ToCharArray()) + 1)
            reValue = 3
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If

    End Sub

    Private Sub ListProj_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListProj.DoubleClick
        Call ButtonYes_Click(Nothing, Nothing)

    End Sub

    '新建工程
    Private Sub BtnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNew.Click
        ' reValue 2 tells the caller to run project creation. No path is set here.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
        reValue = 2
    End Sub

    '打开更多工程
    Private Sub BtnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOpen.Click
        ' Same flow as the index-0 branch of ButtonYes_Click, but reachable whatever the list
        ' selection is.
        Dim dlgFile As New OpenFileDialog
        If Not Directory.Exists(System.Windows.Forms.Application.StartupPath & "\Project") Then
            Directory.CreateDirectory(System.Windows.Forms.Application.StartupPath & "\Project")
        End If
        dlgFile.InitialDirectory = System.Windows.Forms.Application.StartupPath & "\project" '默认目录
        dlgFile.Filter = "算量文件(*.sdf)|*.sdf" '筛选器，只能选择SDF文件
        dlgFile.DefaultExt = "sdf"
        dlgFile.Title = "打开工程"

        If dlgFile.ShowDialog = Windows.Forms.DialogResult.Cancel Then '选择取消
            Exit Sub
        End If

        ProjectPath = dlgFile.FileName.Substring(0, dlgFile.FileName.LastIndexOfAny("\/".ToCharArray()) + 1)
        projpathName = dlgFile.FileName

        If Not FileIsOpen(projpathName) Then
            Me.DialogResult = Windows.Forms.DialogResult.OK '这是把窗体设置为合适的DialogResult
            Me.Close() '关闭窗体
            reValue = 1

        Else
            MsgBox("本工程已打开", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "算量")
        End If
    End Sub


    Private Sub Del_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Del.Click
        '从数据库中删除,不删除文件
        Dim Index_Select As Integer

        ' Index 0 (the "open more" item) and no selection (-1) have no database row to delete.
        If ListProj.SelectedIndex <= 0 Then  '此时无效
            Exit Sub
        End If

        Index_Select = ListProj.SelectedIndex

        sSql = "delete  from sys_project where path=?"
        dbData.SqlParameters.Clear()
        dbData.SqlParameters.Add(Paths(ListProj.SelectedIndex))

        '删除系统工程
        If Not (dbData.ExecSQLPara(sSql, True, "删除系统工程出错！", CommandType.Text)) Then
            Exit Sub
        End If

        ' The list item and the Paths entry are removed at the same position. Removing them
        ' together keeps indices aligned for the items after it. The project file on disk is left
        ' in place.
        ListProj.Items.RemoveAt(Index_Select)
        Paths.Remove(Index_Select)


    End Sub

    ''***重命名
    Private Sub reName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles reName.Click
        Dim reNDlg As reNamedlg
        Dim ProName As String
        Dim OldFolderName As String
        Dim index As Integer
        Dim NewName As String
        Dim OldName As String
        Dim FirstPart As String
        Dim Lastindex As Integer
        Dim OldSelect As Integer

        ' txtPath mirrors Paths for the selection (see ListProj_SelectedIndexChanged). It is empty
        ' for index 0, which blocks renaming the "open more" item.
        ProName = txtPath.Text
        If ProName = "" Then ''没有选择工程
            MsgBox("选择工程！", MsgBoxStyle.Information, "算量")
            Exit Sub
        End If

        If ProName = g_lastMainFile Then
            MsgBox("当前工程不能重命名！", MsgBoxStyle.Information, "算量")
            Exit Sub
        End If

        reNDlg = New reNamedlg

        ' The path is split into its folder and bare file name. For "D:\P\Old\Old.sdf", FirstPart
        ' is "D:\P\Old" and OldName is "Old".
        FirstPart = ProName.Substring(0, ProName.LastIndexOf("\"c))
        Lastindex = ProName.LastIndexOf("\"c) + 1
        index = ProName.LastIndexOf("."c)
        OldName = ProName.Substring(Lastindex, index - Lastindex)
        NewName = ""


        reNDlg.txtOrigName.Text = OldName

        If reNDlg.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        If reNDlg.txtreName.Text = "" Then  '新命名为空
            Exit Sub
        End If
        NewName = reNDlg.txtreName.Text

        OldSelect = ListProj.SelectedIndex
        Try
            If File.Exists(FirstPart & "\" & OldName & ".sdf") Then
                My.Computer.FileSystem.RenameFile(FirstPart & "\" & OldName & ".sdf", NewName & ".sdf")
                My.Computer.FileSystem.RenameDirectory(FirstPart & "..\", NewName)
                '在数据库中更新该行的工程名
                Dim newpath As String
                ' The stored path is rebuilt as parent folder + new name twice. For example,
                ' "D:\P\Old\Old.sdf" renamed to "New" becomes "D:\P\New\New.sdf", and the row is
                ' matched by its old path.
                newpath = FirstPart.Substring(0, FirstPart.LastIndexOf("\"c)) & "\" & NewName

                dbData.SqlParameters.Clear()
                dbData.SqlParameters.Add(NewName)
                dbData.SqlParameters.Add(newpath & "\" & NewName & ".sdf")
                OldFolderName = FirstPart & "\" & OldName & ".sdf"
                dbData.SqlParameters.Add(OldFolderName)

                If dbData.ExecSQLPara("update sys_project set name=? , path=? where path=?", True, "写入项目信息", CommandType.Text) = False Then
                    Exit Sub
                End If

                ' Reloading reorders nothing, because ids are unchanged. The old index therefore
                ' still points at the renamed row.
                Call InitList()
                ListProj.SelectedIndex = OldSelect
            Else

                Exit Sub
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "算量")
        End Try

    End Sub

    ''' <summary>
    ''' Keeps txtPath equal to the selected project's full path. The rename and copy handlers read
    ''' the path from txtPath.
    ''' </summary>
    Private Sub ListProj_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListProj.SelectedIndexChanged
        If ListProj.SelectedItem Is Nothing Then
            txtPath.Text = ""
            Exit Sub
        End If
        If ListProj.SelectedIndex = 0 Then
            txtPath.Text = ""
            Exit Sub
        End If
        txtPath.Text = Paths(ListProj.SelectedIndex)
    End Sub

    Private Sub BtnChangName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnChangName.Click
        Dim FirstPart, NewPath As String
        Dim NewPrjMainFile As String
        Dim ProTemp As ProjClass
        Dim drs As DataSet
        If txtPath.Text = "" Then ''没有选择工程
            MsgBox("选择工程！", MsgBoxStyle.Information, "算量")
            Exit Sub
        End If
        Dim ChangNameDlg As New ChangNameProjectDlg
        ChangNameDlg.txtOrigPath.Text = ListProj.SelectedItem.ToString

        If ChangNameDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                NewPrjMainFile = txtPath.Text
                FirstPart = NewPrjMainFile
                ' Two folder levels are stripped so the copy lands beside the project's own
                ' folder. For "D:\P\Old\Old.sdf" with the new name "Copy", NewPath is
                ' "D:\P\Copy\Copy.sdf".
                FirstPart = FirstPart.Substring(0, FirstPart.LastIndexOf("\"c)) '倒数第二个为工程根目录
                FirstPart = FirstPart.Substring(0, FirstPart.LastIndexOf("\"c)) '避过工程名中的\
                FirstPart = FirstPart & "\" & ChangNameDlg.txtPath.Text & "\" & ChangNameDlg.txtPath.Text & ".sdf" '新文件名需要加上.sdf，避免重名和原文件冲突.sdf

                NewPath = FirstPart

                ProTemp = New ProjClass
                If ProTemp.ProjectChangName(NewPrjMainFile, NewPath) = False Then '复制不成功
                    Exit Sub
                End If


                drs = Nothing
                ' The new id is max(id)+1. On an empty table max is NULL, so the DBNull case
                ' starts ids at 1. A new row is inserted, and the original project's row stays in
                ' the list.
                If dbData.QueryInterfacePara("select max(id)+1 from sys_project", drs, "查询项目信息不成功") = False Then

                    Exit Sub
                End If
                dbData.SqlParameters.Clear()
                If Convert.IsDBNull(drs.Tables(0).Rows(0).Item(0)) Then
                    dbData.SqlParameters.Add(1)
                Else
                    dbData.SqlParameters.Add(CInt(drs.Tables(0).Rows(0).Item(0)))
                End If
                dbData.SqlParameters.Add(ChangNameDlg.txtPath.Text)
                dbData.SqlParameters.Add(NewPath)
                If dbData.ExecSQLPara("insert into sys_project(id, name, path) values(?, ?, ?)", True, "写入项目信息", CommandType.Text) = False Then
                    Exit Sub
                End If
                ' The reload puts the new project first, because the list is ordered by id
                ' descending.
                Call InitList()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub
End Class
