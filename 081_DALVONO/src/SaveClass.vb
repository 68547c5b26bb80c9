' Copies project folders for save-as and keeps rolling backups of the open project, whose folder
' is PubProc.ProjectPath with a trailing backslash. Backups go under a root that setCopyPath reads
' from SysData.sdf, or the application's bak folder if none is set, inside a subfolder named after
' the project folder plus 备份. AutoCopySDF and OpenCopy each create a new folder stamped with the
' current time. AutoCopy then copies the non-sdf files into the most recently written 自动备份 folder,
' so it needs one that AutoCopySDF has already made. AutoCopy and OpenCopy prune through
' DeleteFiles, and SaveAs and AutoCopy share MainForm.ThreadLock so they never run at once.
Imports System.IO
Imports SqlDB


Public Class SaveClass
    Public Path As String = ""

    Public Shared AutoCopyName As String = "readCopy" '自动备份
    Public Shared openCopyName As String = "copy" '打开备份

    ''另存为工程的复制操作
    ''这里不包括继续沿用旧工程工号的情况
    Public Shared Sub OtheSveCopyFile(ByVal fromStr As String, ByVal toStr As String)


        ' Copies only the top-level files of fromStr into toStr, overwriting existing ones;
        ' subfolders fail File.Exists and are skipped. Each target comes from replacing fromStr in
        ' the full path with toStr, which works because GetFileSystemEntries returns paths that
        ' start with fromStr as passed.
        Dim files As String() = Directory.GetFileSystemEntries(fromStr)

        If files Is Nothing OrElse files.Length = 0 Then Return

        Dim ProgFrm As New Func.ProgressFormClass
        ProgFrm.StartProgress("正在另存为工程")

        Dim curProgress As Double = 0
        ' Folders count toward the per-entry share too, so with 4 entries of which 3 are files the
        ' bar stops at 75 rather than 100.
        Dim per As Double = 100 / files.Length

        Try


            For j As Integer = 0 To files.Length - 1

                If File.Exists(files(j)) Then
                    ' The label uses the progress before this step's share is added, so it trails
                    ' the bar by one step.
                    curProgress = ProgFrm.GetCurProgress + per
                    ProgFrm.SetProgress("另存为工程" & CInt(ProgFrm.GetCurProgress) & "%", curProgress)
                    File.Copy(files(j), files(j).Replace(fromStr, toStr), True)
                End If
            Next
        Finally
            ' Finally closes the progress form even when File.Copy throws partway through.
            ProgFrm.EndProgress()
        End Try

        ProgFrm.EndProgress()

    End Sub

    ''' <summary>
    ''' Works like the two-argument overload, except that the entry whose full path equals
    ''' fromfileName is written to tofilename. That name is used as the whole destination path, not
    ''' joined to toStr, and every other top-level file keeps its name under toStr.
    ''' </summary>
    Public Shared Sub OtheSveCopyFile(ByVal fromStr As String, ByVal fromfileName As String, ByVal toStr As String, ByVal tofilename As String)

        Dim files As String() = Directory.GetFileSystemEntries(fromStr)

        If files Is Nothing OrElse files.Length = 0 Then Return

        Dim ProgFrm As New Func.ProgressFormClass
        ProgFrm.StartProgress("正在另存为工程")

        Dim curProgress As Double = 0
        Dim per As Double = 100 / files.Length
        Try


            For j As Integer = 0 To files.Length - 1

                If File.Exists(files(j)) Then
                    ' Exact string match, so fromfileName must be spelled as GetFileSystemEntries
                    ' returns it, fromStr prefix included.
                    If files(j) = fromfileName Then
                        curProgress = ProgFrm.GetCurProgress + per
                        ProgFrm.SetProgress("另存为工程" & CInt(ProgFrm.GetCurProgress) & "%", curProgress)
                        File.Copy(files(j), tofilename, True)
                    Else
                        curProgress = ProgFrm.GetCurProgress + per
                        ProgFrm.SetProgress("另存为工程" & CInt(ProgFrm.GetCurProgress) & "%", curProgress)
                        File.Copy(files(j), files(j).Replace(fromStr, toStr), True)
                    End If

                End If
            Next
        Finally
            ProgFrm.EndProgress()
        End Try

        ProgFrm.EndProgress()

    End Sub

    ''读取系统数据库中自动备份的路径 
    Public Shared Function setCopyPath() As String
        ' Opens its own connection to SysData.sdf under PubProc.SysPath\data\default and reads
        ' copylujin from the first row of SystemInfo. A failed query or an empty table yields an
        ' empty string, which the backup methods treat as no root set.
        Dim sysdbdata As New SqlDB.DbClass

        sysdbdata.DbLogin(PubProc.SysPath & "\data\default\SysData.sdf", "<SYSDATA_DB_PASSWORD>")
        Dim ds As DataSet = Nothing
        Dim strsql As String

        strsql = "select copylujin from SystemInfo "

        sysdbdata.SqlParameters.Clear()
        If sysdbdata.QueryInterfacePara(strsql, ds, "查询备份路径出错") = False Then
            setCopyPath = ""
        Else
            If ds.Tables(0).Rows.Count = 0 Then
                setCopyPath = ""
            Else
                setCopyPath = CStr(ds.Tables(0).Rows(0)(0))
            End If

        End If
        ' Each call opens and closes the system database once.
        sysdbdata.Dispose()
    End Function

    ''另存
    Public Shared Sub SaveAs(ByVal OrigProjectPath As String, ByVal orighProjectName As String, ByVal NewProjectPath As String, ByVal NewProjectName As String)

        ' The lock keeps this copy from overlapping AutoCopy; the early Exit Sub still releases
        ' it.
        SyncLock MainForm.ThreadLock

            ' An existing target folder stops the save, so a save-as never merges into another
            ' project's folder.
            If System.IO.Directory.Exists(NewProjectPath) Then
                MsgBox("算量文件已存在，不能另存")
                Exit Sub
            End If
            System.IO.Directory.CreateDirectory(NewProjectPath & "\")
            ' The trailing backslash makes the Replace in OtheSveCopyFile land files inside the
            ' new folder; NewProjectName is the full destination for the file named
            ' orighProjectName.
            OtheSveCopyFile(OrigProjectPath, orighProjectName, NewProjectPath & "\", NewProjectName)
        End SyncLock

    End Sub

    ''另存
    Public Shared Sub SaveAs(ByVal OrigProjectPath As String, ByVal NewProjectPath As String)

        ' Same guard and lock as the renaming overload, but every top-level file keeps its name.
        SyncLock MainForm.ThreadLock

            If System.IO.Directory.Exists(NewProjectPath) Then
                MsgBox("算量文件已存在，不能另存")
                Exit Sub
            End If
            System.IO.Directory.CreateDirectory(NewProjectPath & "\")
            OtheSveCopyFile(OrigProjectPath, NewProjectPath & "\")


        End SyncLock

    End Sub

    ''自动备份
    Public Shared Sub AutoCopy()
        SyncLock MainForm.ThreadLock


            Dim BakPath As String = setCopyPath() ''之前设置的路径
            Dim i As Integer
            Dim subFiles() As String ''子文件中的所有文件
            Dim projectname As String '' 工程名
            Dim mailFilePath As String '' 主文件夹
            Dim mailprojectName As String
            Dim proPath As String
            Dim projectDir() As String

            Dim newDt, oldDt As DateTime
            Dim oldname, newname As String
            Dim times As Integer

            mailFilePath = ""
            If Not System.IO.Directory.Exists(PubProc.ProjectPath) Then Return

            ' Dropping the trailing backslash lets LastIndexOf find the folder's own name:
            ' ProjectPath C:\work\Alpha\ gives the backup subfolder <root>\Alpha备份\.
            proPath = PubProc.ProjectPath.Substring(0, PubProc.ProjectPath.Length - 1)
            subFiles = Directory.GetFiles(PubProc.ProjectPath)
            If subFiles Is Nothing OrElse subFiles.Length = 0 Then Return

            ''取得工程名 去掉路径和.sdf 后缀

            projectname = ""

            ' Without Exit For the last .sdf found supplies the project name, unlike OpenCopy,
            ' which takes the first.
            For i = 0 To subFiles.Length - 1
                If subFiles(i).Substring(subFiles(i).LastIndexOf(".")) = ".sdf" Then
                    ' Takes the text between the last backslash and the last dot, so
                    ' C:\work\Alpha\Beam.sdf gives Beam.
                    projectname = subFiles(i).Substring(subFiles(i).LastIndexOf("\") + 1, subFiles(i).LastIndexOf(".") - subFiles(i).LastIndexOf("\") - 1)
                End If
            Next

            ''如果没有之前设置的路径 ，则取当前路径下的一个bak文件夹中
            If BakPath Is Nothing OrElse BakPath.Length = 0 Then
                Dim tmp As String = Application.StartupPath
                mailFilePath = tmp & "\bak\"
            Else
                mailFilePath = BakPath & "\"
            End If
            ' Only the root is created here; the per-project subfolder is made by CreateDirectory
            ' in AutoCopySDF or OpenCopy.
            If Not System.IO.Directory.Exists(mailFilePath) Then
                System.IO.Directory.CreateDirectory(mailFilePath)
            End If

            mailFilePath = mailFilePath & proPath.Substring(proPath.LastIndexOf("\") + 1) & "备份\"
            ''取所有备份文件夹
            projectDir = System.IO.Directory.GetDirectories(mailFilePath)
            mailprojectName = "工程" & projectname & "自动备份"
            If projectDir Is Nothing OrElse projectDir.Length = 0 Then
                Return
            End If


            ''迭代文件夹 获得修改时间最早和最新的文件夹
            oldname = ""
            newname = ""
            times = 0
            ' Despite the names, oldname ends as the most recently written matching folder and
            ' newname as the least recently written, since oldDt takes later times and newDt
            ' earlier ones.
            For i = 0 To projectDir.Length - 1
                '如果含有工程名称
                If projectDir(i).Contains(mailprojectName) Then
                    ''如果为第一个
                    If times < 1 Then
                        oldDt = System.IO.Directory.GetLastWriteTime(projectDir(i))
                        newDt = System.IO.Directory.GetLastWriteTime(projectDir(i))

                        oldname = projectDir(i)
                        newname = projectDir(i)
                    Else
                        ''保留 文件修改时间里 最早和最新的 文件夹名称
                        If System.IO.Directory.GetLastWriteTime(projectDir(i)) > oldDt Then
                            oldDt = System.IO.Directory.GetLastWriteTime(projectDir(i))
                            oldname = projectDir(i)
                        End If
                        If System.IO.Directory.GetLastWriteTime(projectDir(i)) < newDt Then
                            newDt = System.IO.Directory.GetLastWriteTime(projectDir(i))
                            newname = projectDir(i)
                        End If
                    End If
                    times = times + 1
                End If

            Next

            ' Empty when no folder contains 工程<name>自动备份, that is, before AutoCopySDF has made one
            ' for this project.
            If oldname Is Nothing OrElse oldname = "" Then
                Return
            End If

            ' Refreshes the newest backup with the current non-sdf files, beside the sdf copy
            ' AutoCopySDF put there.
            AutoCopyFile(PubProc.ProjectPath, oldname & "\") '自动备份 不备份sdf

            ' times counts every matching folder; at four or more the least recently written is
            ' removed, one per call, so four folders become three.
            If times > 3 Then ''大于三个时候删除掉一个
                If newname <> PubProc.ProjectPath Then
                    DeleteFiles(newname)
                End If

            End If
        End SyncLock

    End Sub

    ''自动备份sdf
    Public Shared Sub AutoCopySDF()


        ' Runs without MainForm.ThreadLock, unlike AutoCopy. Creates a new timestamped
        ' 工程<name>自动备份 folder holding only the .sdf files and removes nothing, leaving pruning to
        ' AutoCopy.
        Dim BakPath As String = setCopyPath() ''之前设置的路径
        Dim i As Integer
        Dim subFiles() As String ''子文件中的所有文件
        Dim projectname As String '' 工程名
        Dim mailFilePath As String = "" '主文件夹名称

        Dim proPath As String

        If Not System.IO.Directory.Exists(PubProc.ProjectPath) Then
            Return
        End If
        proPath = PubProc.ProjectPath.Substring(0, PubProc.ProjectPath.Length - 1)
        subFiles = Directory.GetFiles(PubProc.ProjectPath)

        If subFiles Is Nothing OrElse subFiles.Length = 0 Then Return

        ''取得工程名 去掉路径和.sdf 后缀

        projectname = ""

        For i = 0 To subFiles.Length - 1
            If subFiles(i).Substring(subFiles(i).LastIndexOf(".")) = ".sdf" Then
                projectname = subFiles(i).Substring(subFiles(i).LastIndexOf("\") + 1, subFiles(i).LastIndexOf(".") - subFiles(i).LastIndexOf("\") - 1)
            End If
        Next

        ''如果没有之前设置的路径 ，则取当前路径下的一个bak文件夹中
        If BakPath Is Nothing OrElse BakPath.Length = 0 Then
            Dim tmp As String = Application.StartupPath
            mailFilePath = tmp & "\bak\"
        Else
            mailFilePath = BakPath & "\"
        End If
        If Not System.IO.Directory.Exists(mailFilePath) Then
            System.IO.Directory.CreateDirectory(mailFilePath)
        End If

        ''get filepath 
        mailFilePath = mailFilePath & proPath.Substring(proPath.LastIndexOf("\") + 1) & "备份\"
        Dim bakupfilepath As String ''文件路径为主路径 + 工程 + "自动备份" + 时间 
        ' CStr(Now) follows the current culture's format, and its colons and slashes become dashes
        ' so the time can sit in a folder name.
        bakupfilepath = mailFilePath & "工程" & projectname & "自动备份" & CStr(Now).Replace(":", "-").Replace("/", "-").Replace("\", "-") & "\"
        ' CreateDirectory also creates the missing <project>备份 folder on the way.
        System.IO.Directory.CreateDirectory(bakupfilepath)
        ''保留access
        For i = 0 To subFiles.Length - 1
            If subFiles(i).Substring(subFiles(i).LastIndexOf(".")) = ".sdf" Then
                ' ProjectPath and bakupfilepath both end in a backslash, so the Replace puts the
                ' file directly in the new folder.
                File.Copy(subFiles(i), subFiles(i).Replace(PubProc.ProjectPath, bakupfilepath), True)

            End If
        Next

    End Sub

    ''打开 备份
    Public Shared Sub OpenCopy()
        ' Snapshots every top-level project file into a new timestamped 打开<name>工程备份 folder, then
        ' prunes those folders.
        Dim BakPath As String = setCopyPath() ''之前设置的路径
        Dim i As Integer
        Dim subFiles() As String ''子文件中的所有文件
        Dim projectname As String '' 工程名
        Dim mailFilePath As String = "" '主文件夹名称

        Dim proPath As String

        If Not System.IO.Directory.Exists(PubProc.ProjectPath) Then
            Return
        End If

        proPath = PubProc.ProjectPath.Substring(0, PubProc.ProjectPath.Length - 1)
        subFiles = Directory.GetFiles(PubProc.ProjectPath)

        If subFiles Is Nothing OrElse subFiles.Length = 0 Then Return

        ''取得工程名 去掉路径和.sdf 后缀

        projectname = ""

        For i = 0 To subFiles.Length - 1
            If subFiles(i).Substring(subFiles(i).LastIndexOf(".")) = ".sdf" Then
                projectname = subFiles(i).Substring(subFiles(i).LastIndexOf("\") + 1, subFiles(i).LastIndexOf(".") - subFiles(i).LastIndexOf("\") - 1)
                ' Exit For makes the first .sdf found name the project.
                Exit For
            End If
        Next

        ''如果没有之前设置的路径 ，则取当前路径下的一个bak文件夹中
        If BakPath Is Nothing OrElse BakPath.Length = 0 Then
            Dim tmp As String = Application.StartupPath
            mailFilePath = tmp & "\bak\"
        Else
            mailFilePath = BakPath & "\"
        End If
        If Not System.IO.Directory.Exists(mailFilePath) Then
            System.IO.Directory.CreateDirectory(mailFilePath)
        End If

        ''get filepath 
        mailFilePath = mailFilePath & proPath.Substring(proPath.LastIndexOf("\") + 1) & "备份\"
        Dim bakupfilepath As String ''文件路径为主路径 + 打开 + 工程 + "工程备份" + 时间 
        bakupfilepath = mailFilePath & "打开" & projectname & "工程备份" & CStr(Now).Replace(":", "-").Replace("/", "-").Replace("\", "-") & "\"
        System.IO.Directory.CreateDirectory(bakupfilepath)

        ' The folder is created just before, so the scan below counts it among the matches.
        CopyFileFirst(PubProc.ProjectPath, bakupfilepath)

        ''鉴别打开备份文件夹 并删除时间最早的那一个
        Dim projectDir1() As String
        projectDir1 = System.IO.Directory.GetDirectories(mailFilePath)
        Dim mailprojectName As String = "打开" & projectname & "工程备份"

        If projectDir1 Is Nothing OrElse projectDir1.Length = 0 Then
            Return
        End If

        Dim temp As String
        Dim newdt As DateTime
        Dim newtemp As String
        Dim times As Integer

        temp = ""
        newtemp = ""
        times = 0

        ' newtemp ends as the least recently written matching folder.
        For i = 0 To projectDir1.Length - 1
            ''如果对照名不相同则跳入下一个循环
            If projectDir1(i).Contains(mailprojectName) = False Then
                Continue For
            End If
            If times < 1 Then
                newdt = System.IO.Directory.GetLastWriteTime(projectDir1(i))
                newtemp = projectDir1(i)
            Else

                If System.IO.Directory.GetLastWriteTime(projectDir1(i)) < newdt Then
                    newdt = System.IO.Directory.GetLastWriteTime(projectDir1(i))
                    newtemp = projectDir1(i)
                End If

            End If
            times = times + 1
        Next

        ' With three matches, the new one included, the oldest is deleted and two remain; only one
        ' goes per call.
        If times > 2 Then ''大于两个时候删除掉一个
            If newtemp <> PubProc.ProjectPath Then
                DeleteFiles(newtemp)
            End If

        End If

    End Sub
    ''首先备份所有文件
    Public Shared Sub CopyFileFirst(ByVal fromStr As String, ByVal toStr As String)

        ' Same top-level copy with progress as OtheSveCopyFile, under backup labels; subfolders
        ' are not copied.
        Dim files As String() = Directory.GetFileSystemEntries(fromStr)

        If files Is Nothing OrElse files.Length = 0 Then Return

        Dim ProgFrm As New Func.ProgressFormClass
        ProgFrm.StartProgress("正在备份工程")

        Dim curProgress As Double = 0
        Dim per As Double = 100 / files.Length
        Try
            For j As Integer = 0 To files.Length - 1
                If File.Exists(files(j)) Then
                    curProgress = ProgFrm.GetCurProgress + per
                    ProgFrm.SetProgress("备份工程" & CInt(ProgFrm.GetCurProgress) & "%", curProgress)
                    File.Copy(files(j), files(j).Replace(fromStr, toStr), True)
                End If
            Next

        Finally
            ProgFrm.EndProgress()
        End Try

        ProgFrm.EndProgress()

    End Sub

    ''复制文件
    Public Shared Sub CopyFile(ByVal fromStr As String, ByVal toStr As String)
        ' Unlike the other copy methods this recurses into subfolders and shows no progress; toStr
        ' must end with a backslash because subfolder targets append the folder name to it.
        Dim files As String() = Directory.GetFileSystemEntries(fromStr)

        If files Is Nothing OrElse files.Length = 0 Then Return

        Dim curProgress As Double = 0
        Dim per As Double = 100 / files.Length

        For j As Integer = 0 To files.Length - 1
            If File.Exists(files(j)) Then
                File.Copy(files(j), files(j).Replace(fromStr, toStr), True)
            End If

            ''复制文件夹
            If Directory.Exists(files(j)) Then
                ' The last path segment is the subfolder name; both paths get a trailing backslash
                ' so the Replace in the recursive call keeps matching.
                Dim ft As String = files(j).Substring(files(j).LastIndexOf("\") + 1)
                Dim ft1 As String
                Dim tt1 As String
                ft1 = toStr & ft & "\"
                tt1 = files(j) & "\"
                Directory.CreateDirectory(ft1)
                CopyFile(tt1, ft1)
            End If
        Next

    End Sub

    '自动备份时，不复制sdf文件
    Public Shared Sub AutoCopyFile(ByVal fromStr As String, ByVal toStr As String)

        ' Copies top-level files except .sdf ones, which AutoCopySDF copies, overwriting files of
        ' the same name.
        Dim files As String() = Directory.GetFileSystemEntries(fromStr)

        If files Is Nothing OrElse files.Length = 0 Then Return

        For j As Integer = 0 To files.Length - 1
            If File.Exists(files(j)) Then
                If files(j).Substring(files(j).LastIndexOf(".")) = ".sdf" Then
                    Continue For
                End If
                File.Copy(files(j), files(j).Replace(fromStr, toStr), True)
            End If
        Next
    End Sub

    ''保存另存
    Public Shared Sub SaveCopyFile(ByVal fromStr As String, ByVal toStr As String, ByVal name As String)

        ' Copies top-level files into toStr and renames each .sdf to name.sdf. Replacing a whole
        ' path with the target yields exactly the target, so several .sdf files overwrite one
        ' another and the last listed remains.
        Dim files As String() = Directory.GetFileSystemEntries(fromStr)

        If files Is Nothing OrElse files.Length = 0 Then Return


        For j As Integer = 0 To files.Length - 1
            If File.Exists(files(j)) Then
                If files(j).Substring(files(j).LastIndexOf(".")) = ".sdf" Then
                    File.Copy(files(j), files(j).Replace(files(j), toStr & name & ".sdf"), True)
                Else
                    File.Copy(files(j), files(j).Replace(fromStr, toStr), True)
                End If
            End If
        Next
    End Sub

    ''删除目录及文件
    Public Shared Sub DeleteFiles(ByVal str As String)
        ' Deletes depth first: files go, each subfolder is emptied and removed by the recursive
        ' call, and only then is str removed, since Directory.Delete without the recursive flag
        ' needs an empty folder.
        Dim files As String() = Directory.GetFileSystemEntries(str)

        If files Is Nothing OrElse files.Length = 0 Then
            Directory.Delete(str)
        Else


            For j As Integer = 0 To files.Length - 1
                If File.Exists(files(j)) Then
                    File.Delete(files(j))
                End If
                If Directory.Exists(files(j)) Then
                    DeleteFiles(files(j))
                End If
            Next
            Directory.Delete(str)

        End If
    End Sub

End Class
