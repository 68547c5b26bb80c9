' Static helpers for moving text and bytes between strings and files, cutting names, extensions
' and versions out of path strings, and listing or searching the files of one folder. Every writer
' first calls CreateDirectory on the part of the path before its last backslash, then opens the
' file with FileMode.Create, so an existing file is overwritten. Text is always read and written
' as UTF-8, which matches FileReadToString and FileReadToByte. Folder scans use Directory.GetFiles
' on the given folder only, so files in subfolders are not returned.
Imports System.IO
Imports System.Text
Public Class FileHelpClass
    ''' <summary>
    ''' 将字符串写成文件
    ''' </summary>
    ''' <param name="path">写入文件的地址、名称</param>
    ''' <param name="info">写入的内容</param>
    Public Shared Sub FileWrite(ByVal path As String, ByVal info As String)
        ''创建地址文件
        CreateDirectory(path.Substring(0, path.LastIndexOf("\")))
        ' FileMode.Create makes a new file or truncates an existing one, so the old content is
        ' replaced rather than appended to.
        Using fs As FileStream = New FileStream(path, FileMode.Create)
            Dim sw As StreamWriter = New StreamWriter(fs, System.Text.Encoding.UTF8)
            '开始写入
            sw.Write(info)
            '清空缓冲区
            sw.Flush()
            '关闭流
            sw.Close()
            fs.Close()
            sw.Dispose()
            fs.Dispose()
        End Using
    End Sub
    ''' <summary>
    ''' 以字符串方式读取文件
    ''' </summary>
    ''' <param name="path">文件地址与名称</param>
    Public Shared Function FileRead(ByVal path As String) As String
        Dim sb As StringBuilder = New StringBuilder()
        Using fs As StreamReader = New StreamReader(path, System.Text.Encoding.UTF8)
            ' ReadToEnd takes the whole file, line breaks included. An empty file gives "".
            sb.Append(fs.ReadToEnd())
            fs.Close()
            fs.Dispose()
        End Using
        Return sb.ToString()
    End Function
    ''' <summary>
    ''' 以字节方式读取文件
    ''' </summary>
    ''' <param name="path">文件地址与名称</param>
    Public Shared Function FileReadByte(ByVal path As String) As Byte()
        Dim byData() As Byte = Nothing
        ' FileMode.Open throws if the file does not exist, so callers should check first, for
        ' example with File.Exists.
        Using fs As FileStream = New FileStream(path, FileMode.Open)
            Dim br As BinaryReader = New BinaryReader(fs)
            ' The whole file is read in one call, sized from the stream length.
            byData = br.ReadBytes(CInt(fs.Length))
            fs.Close()
        End Using
        Return byData
    End Function
    ''' <summary>
    ''' 通过二进制写入文件
    ''' </summary>
    ''' <param name="path">写入的文件夹地址与文件名称</param>
    ''' <param name="byData">写入的二进制内容</param>
    Public Shared Sub FileWrietByte(ByVal path As String, ByVal byData() As Byte)
        ''创建地址文件
        CreateDirectory(path.Substring(0, path.LastIndexOf("\")))
        Using fs As FileStream = New FileStream(path, FileMode.Create)
            Dim bw As BinaryWriter = New BinaryWriter(fs)
            '开始写入
            bw.Write(byData)
            '清空缓冲区
            bw.Flush()
            '关闭流
            bw.Close()
            bw.Dispose()
            fs.Close()
        End Using
    End Sub
    ''' <summary>
    ''' 文件转为字符串，通过转为byte()转为string
    ''' </summary>
    ''' <param name="buff">文件的字节</param>
    Public Shared Function FileReadToString(ByVal buff() As Byte) As String
        ' This undoes FileReadToByte, so a string passed through both comes back unchanged.
        Return System.Text.Encoding.UTF8.GetString(buff)
    End Function
    ''' <summary>
    ''' 文件转为字节
    ''' </summary>
    ''' <param name="info">需要转为字节的文件内容</param>
    Public Shared Function FileReadToByte(ByVal info As String) As Byte()
        Return System.Text.Encoding.UTF8.GetBytes(info)
    End Function
    Public Shared Function IsFileType(ByVal path As String, ByVal fileType As String) As Boolean
        Dim isFile As Boolean = False
        If Not String.IsNullOrEmpty(path) Then
            ' The type starts at the last dot of the whole path and keeps the dot.
            ' "C:\lib\door.rfa" and "C:\v1.2\door.rfa" both give ".rfa". The
            ' comparison is case-sensitive. A non-empty path with no dot throws.
            Dim type As String = path.Substring(path.LastIndexOf("."), path.Length - path.LastIndexOf("."))
            If type = fileType Then
                isFile = True
            End If
        End If
        Return isFile
    End Function
    ''' <summary>
    ''' 获取文件地址中的文件名称
    ''' </summary>
    ''' <param name="path">地址</param>
    ''' <param name="isType">是否显示文件类型，True显示，false不显示</param>
    Public Shared Function GetFileName(ByVal path As String, Optional isType As Boolean = True) As String
        ' A path ending in a backslash names a folder, so no file name is returned.
        If path.Length = (path.LastIndexOf("\") + 1) Then
            Return ""
        End If
        Dim fileName As String = path.Substring(path.LastIndexOf("\") + 1)
        ' Without the type, the name is cut at its first dot: "a.b.rfa" gives "a". A name with no
        ' dot throws here.
        If Not isType Then
            fileName = fileName.Substring(0, fileName.IndexOf("."))
        End If
        Return fileName
    End Function
    ''' <summary>
    ''' 获取文件地址中的文件类型
    ''' </summary>
    ''' <param name="path">地址</param>
    Public Shared Function GetFileType(ByVal path As String) As String
        ' A path that ends in a dot has an empty type. An empty path also returns "" here, because
        ' -1 + 1 equals its length of 0.
        If path.Length = (path.LastIndexOf(".") + 1) Then
            Return ""
        End If
        ' The last dot anywhere in the path is used, so "C:\lib\door.rfa" gives ".rfa", dot
        ' included.
        Dim type As String = path.Substring(path.LastIndexOf("."))
        Return type
    End Function
    ''' <summary>
    ''' 获取文件获取文件版本：格式 {大版本}.{小版本}.{打包}.{修订号}。 这样可以利用第四位来获取
    ''' </summary>
    ''' <param name="path">地址</param>
    Public Shared Function GetFileVersionInfo(ByVal path As String) As String
        Dim version As String = ""
        Try
            Dim vi As FileVersionInfo = FileVersionInfo.GetVersionInfo(path)
            version = String.Format("{0}.{1}.{2}.{3}", vi.FileMajorPart, vi.FileMinorPart, vi.FileBuildPart, vi.FilePrivatePart)
        Catch ex As Exception
            ' Any failure, such as a missing file, yields "" instead of an exception.
            version = ""
        End Try
        Return version
    End Function
    ''' <summary>
    ''' 流形式写入文件
    ''' </summary>
    ''' <param name="path">文件夹与文件名</param>
    ''' <param name="byData">内容</param>
    Public Shared Sub FileSave(ByVal path As String, ByVal byData() As Byte)
        ''创建地址文件
        CreateDirectory(path.Substring(0, path.LastIndexOf("\")))
        ' The bytes go straight to the FileStream, so the result is the same as FileWrietByte.
        Using fs As FileStream = New FileStream(path, FileMode.Create)
            Dim br As BinaryReader = New BinaryReader(fs)
            fs.Write(byData, 0, byData.Length)
            fs.Close()
        End Using
    End Sub
    ''' <summary>
    ''' 删除文件
    ''' </summary>
    ''' <param name="path">包含文件名的地址</param>
    Public Shared Sub FileDelete(ByVal path As String)
        ' A missing file is skipped, so deleting twice is harmless.
        If (File.Exists(path)) Then
            File.Delete(path)
        End If
    End Sub
    ''' <summary>
    ''' 创建文件夹
    ''' </summary>
    ''' <param name="path">地址</param>
    Public Shared Function CreateDirectory(ByVal path As String) As Boolean
        Dim isCreate As Boolean = False
        If (Not Directory.Exists(path)) Then
            ' Directory.CreateDirectory also creates any missing parent folders.
            Directory.CreateDirectory(path)
            ' True means the folder was created now. False means it already existed.
            isCreate = True
        End If
        Return isCreate
    End Function

    ''' <summary>
    ''' 获取文件目录下所有文件名
    ''' </summary>
    ''' <param name="path">文件目录，包含子文件</param>
    ''' <param name="fileType">文件类型[.txt]</param>
    ''' <param name="isShowType">是否显示文件类型，False为不显示</param>
    Public Shared Function DirectoryAllFileName(ByVal path As String, ByVal fileType As String, ByVal isShowType As Boolean) As List(Of String)
        Dim listFile As List(Of String) = New List(Of String)()
        If Not Directory.Exists(path) Then
            Return listFile
        End If
        Dim strs() As String = Directory.GetFiles(path)
        For Each item As String In strs
            ' Files with no dot have no type and can never match, so they are skipped.
            If item.LastIndexOf(".") < 0 Then Continue For
            Dim type As String = item.Substring(item.LastIndexOf("."), item.Length - item.LastIndexOf("."))
            Dim name As String = item.Substring(item.LastIndexOf("\") + 1)
            ' The match ignores case and surrounding spaces, and fileType must include the dot: "
            ' .TXT" matches "notes.txt".
            If type.Trim().ToLower() = fileType.Trim().ToLower() Then
                If isShowType Then
                    listFile.Add(name)
                Else
                    ' Only the last extension is removed here, so "a.b.txt" gives "a.b", unlike
                    ' GetFileName, which cuts at the first dot.
                    listFile.Add(name.Substring(0, name.LastIndexOf(".")))
                End If
            End If
        Next
        Return listFile
    End Function
    ''' <summary>
    ''' 获取文件目录下所有文件名
    ''' </summary>
    ''' <param name="path">文件目录，包含子文件</param>
    ''' <param name="isShowType">是否显示文件类型，False为不显示</param>
    Public Shared Function DirectoryAllFileName(ByVal path As String, ByVal isShowType As Boolean) As List(Of String)
        Dim listFile As List(Of String) = New List(Of String)()
        If Not Directory.Exists(path) Then
            Return listFile
        End If
        Dim strs() As String = Directory.GetFiles(path)
        For Each item As String In strs
            Dim type As String = If(item.LastIndexOf(".") < 0, "", item.Substring(item.LastIndexOf(".")))
            Dim name As String = item.Substring(item.LastIndexOf("\") + 1)
            ' Names with no dot have nothing to strip and are added whole.
            If isShowType OrElse name.LastIndexOf(".") < 0 Then
                listFile.Add(name)
            Else
                listFile.Add(name.Substring(0, name.LastIndexOf(".")))
            End If
        Next
        Return listFile
    End Function
    ''' <summary>
    ''' 判断目录下是否存在指定文件名，不包含目录文件
    ''' </summary>
    ''' <param name="path">地址</param>
    ''' <param name="existFileName">存在的文件名称</param>
    Public Shared Function IsDirectoryExistFileName(ByVal path As String, ByVal existFileName As String) As Boolean
        If Not Directory.Exists(path) Then
            Return False
        End If
        Dim strs() As String = Directory.GetFiles(path)
        For Each item As String In strs
            Dim type As String = If(item.LastIndexOf(".") < 0, "", item.Substring(item.LastIndexOf(".")))
            Dim name As String = item.Substring(item.LastIndexOf("\") + 1)
            ' The full name, extension included, is compared without regard to case, and the loop
            ' stops at the first match.
            If existFileName.ToLower() = name.ToLower() Then
                Return True
            End If
        Next
        Return False
    End Function

End Class
