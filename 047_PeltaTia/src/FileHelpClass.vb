Imports System.IO
Imports System.Windows.Media.Imaging
Imports System.Text

''' <summary>
''' File helpers. Paths are split on backslash only. The writers need at least one backslash in
''' path, because the folder part is taken up to the last one.
''' </summary>
Public Class FileHelpClass

    '文件写入
    Public Shared Sub FileWrite(path As String, info As String)
        CreateDirectory(path.Substring(0, path.LastIndexOf("\")))
        ' FileMode.Create replaces an existing file. Encoding.UTF8 makes StreamWriter write a byte
        ' order mark first.
        Using write As New FileStream(path, FileMode.Create)
            Dim mWriter As New StreamWriter(write, Encoding.UTF8)
            mWriter.Write(info)
            mWriter.Flush()
            mWriter.Close()
            write.Close()
            mWriter.Dispose()
            write.Dispose()
        End Using
    End Sub

    '文件读取
    Public Shared Function FileRead(path As String) As String
        Dim sbText As New StringBuilder()
        Using read As New StreamReader(path, Encoding.UTF8)
            ' ReadToEnd keeps every line break: "a", "b", "c" on three lines come back as they
            ' are. An empty file gives "".
            sbText.Append(read.ReadToEnd())
            read.Close()
            read.Dispose()
        End Using
        Return sbText.ToString()
    End Function

    '文件读取byte,bitmapimage
    Public Shared Function FileReadByte(path As String) As Byte()
        Dim buff As Byte() = Nothing
        ' FileMode.Open throws when the file does not exist.
        Using fstream As New FileStream(path, FileMode.Open)
            Dim reader As New BinaryReader(fstream)
            Dim len As Long = fstream.Length
            ' CInt overflows for files larger than Int32.MaxValue bytes.
            buff = reader.ReadBytes(CInt(len))
            fstream.Close()
        End Using
        Return buff
    End Function

    '写入byte
    Public Shared Sub FileWrietByte(path As String, byData As Byte())
        CreateDirectory(path.Substring(0, path.LastIndexOf("\")))
        Using write As New FileStream(path, FileMode.Create)
            Dim mWriter As New BinaryWriter(write)
            ' Writes the raw bytes with no length prefix and replaces any existing content.
            mWriter.Write(byData)
            mWriter.Flush()
            mWriter.Close()
            mWriter.Dispose()
            write.Close()
        End Using
    End Sub
    '二进制转文字
    Public Shared Function FileReadToString(buff As Byte()) As String
        ' A leading byte order mark is not stripped, so text saved by FileWrite decodes with
        ' U+FEFF in front.
        Return Encoding.UTF8.GetString(buff)
    End Function
    '文字转二进制
    Public Shared Function FileReadToByte(info As String) As Byte()
        Return Encoding.UTF8.GetBytes(info)
    End Function

    '判断是否这种类型
    Public Shared Function IsFileType(path As String, fileType As String) As Boolean
        Dim isThis As Boolean = False
        If Not String.IsNullOrEmpty(path) Then
            ' The extension runs from the last dot in the whole path, dot included:
            ' "C:\v1.2\a.txt" gives ".txt". A path with no dot throws. fileType must carry the
            ' leading dot.
            Dim lstrType As String = path.Substring(path.LastIndexOf("."), path.Length - path.LastIndexOf("."))
            If lstrType = fileType Then
                isThis = True
            End If
        End If
        Return isThis
    End Function

    Public Shared Function GetFileName(path As String, Optional isType As Boolean = True) As String
        ' A path ending in a separator (\ or /) has no name and gives "". Without any separator the whole
        ' path is the name.
        If path.Length = path.LastIndexOfAny({"\"c, "/"c}) + 1 Then Return ""
        Dim str As String = path.Substring(path.LastIndexOfAny({"\"c, "/"c}) + 1)
        ' Cuts at the first dot: "b.c.txt" gives "b". A name with no dot throws.
        If Not isType Then str = str.Substring(0, str.IndexOf("."))
        Return str
    End Function
    Public Shared Function GetFileType(path As String) As String
        ' Takes the text from the last dot, dot included: "a.tar.gz" gives ".gz". An empty path or
        ' one ending in a dot gives "".
        If path.Length = (path.LastIndexOf(".") + 1) Then Return ""
        Return path.Substring(path.LastIndexOf("."))
    End Function


    '获取文件版本号
    Public Shared Function GetFileVersionInfo(path As String) As String
        Dim versionStr As String = ""
        Try
            '创建一个FileVersionInfo对象。通过FileVersionInfo用于查看文件版本，
            Dim myFileVersionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(path)
            versionStr = String.Format("v{0}.{1}.{2}.{3}", myFileVersionInfo.FileMajorPart, myFileVersionInfo.FileMinorPart, myFileVersionInfo.FileBuildPart, myFileVersionInfo.FilePrivatePart)
        Catch ex As Exception
            versionStr = ""
        End Try
        Return versionStr
    End Function

    '文件保存
    Public Shared Sub FileSave(path As String, byData As Byte())
        CreateDirectory(path.Substring(0, path.LastIndexOf("\")))
        ' Writes the raw bytes and replaces an existing file.
        Using fstream As New FileStream(path, FileMode.Create)
            Dim reader As New BinaryReader(fstream)
            fstream.Write(byData, 0, byData.Length)
            fstream.Close()
        End Using
    End Sub

    '删除文件
    Public Shared Sub FileDelete(path As String)
        ' A missing file is left alone.
        If File.Exists(path) Then
            File.Delete(path)
        End If
    End Sub

    '创建文件夹
    Public Shared Function CreateDirectory(path As String) As Boolean
        ' Returns True only when the folder had to be created. CreateDirectory also creates
        ' missing parent folders.
        Dim isCreate As Boolean = False
        If Not Directory.Exists(path) Then
            Directory.CreateDirectory(path)
            isCreate = True
        End If
        Return isCreate
    End Function

    ''' <summary>
    ''' 获取这个文件夹全部文件 并且 带后缀集合
    ''' </summary>
    Public Shared Function DirectoryAllFileName(path As String, fileType As String, isShowType As Boolean) As List(Of String)
        Dim listFile = New List(Of String)
        ' Only files directly in the folder are listed. A missing folder gives an empty list.
        If Not Directory.Exists(path) Then
            Return listFile
        End If
        For Each add As String In Directory.GetFiles(path)
            ' The extension comes from the last dot in the full path; a file path with no dot is
            ' skipped. The comparison ignores case and surrounding spaces, and fileType includes the
            ' dot, as in ".rfa".
            If add.LastIndexOf(".") < 0 Then Continue For
            Dim type As String = add.Substring(add.LastIndexOf("."), add.Length - add.LastIndexOf("."))
            Dim str As String = add.Substring(add.LastIndexOf("\") + 1)
            If type.Trim().ToLower() = fileType.Trim().ToLower() Then
                If isShowType = True Then
                    listFile.Add(str)
                Else
                    ' Without the extension, the name is cut at its last dot: "a.b.rfa" gives
                    ' "a.b".
                    listFile.Add(str.Substring(0, str.LastIndexOf(".")))
                End If
            End If
        Next
        Return listFile
    End Function


    ''' <summary>
    ''' 获取这个文件全部文件
    ''' </summary>
    Public Shared Function DirectoryAllFileName(path As String, isShowType As Boolean) As List(Of String)
        Dim listFile = New List(Of String)
        If Not Directory.Exists(path) Then
            Return listFile
        End If
        For Each add As String In Directory.GetFiles(path)
            ' All files are listed whatever their extension; a name with no dot stays whole.
            Dim type As String = If(add.LastIndexOf(".") < 0, "", add.Substring(add.LastIndexOf(".")))
            Dim str As String = add.Substring(add.LastIndexOf("\") + 1)
            If isShowType = True OrElse str.LastIndexOf(".") < 0 Then
                listFile.Add(str)
            Else
                listFile.Add(str.Substring(0, str.LastIndexOf(".")))
            End If
        Next
        Return listFile
    End Function


    '文件夹是否存在这个文件
    Public Shared Function IsDirectoryExistFileName(path As String, existFileName As String) As Boolean
        If Not Directory.Exists(path) Then
            Return False
        End If
        For Each add As String In Directory.GetFiles(path)
            Dim type As String = If(add.LastIndexOf(".") < 0, "", add.Substring(add.LastIndexOf(".")))
            Dim str As String = add.Substring(add.LastIndexOf("\") + 1)
            ' The match includes the extension and ignores case. Subfolders are not searched.
            If existFileName.ToLower() = str.ToLower Then
                Return True
            End If
        Next
        Return False
    End Function
End Class
