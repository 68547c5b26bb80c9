' Static helpers that write and read text files as UTF-8, read and write byte files, convert
' between bytes and strings, pick apart file names and extensions, read version numbers, delete
' files and create folders. Each writer first calls CreateDirectory on the text before the last
' backslash, so paths must use "\" separators. Writers open with FileMode.Create, which replaces
' any existing file.
Imports System.Text
Imports System.IO
Imports System.Diagnostics

Namespace Common
    Public Class FileHelpClass

        ''' <summary>
        ''' 写入文件
        ''' </summary>
        ''' <param name="path">文件路径</param>
        ''' <param name="info">写入内容</param>
        Public Shared Sub FileWrite(ByVal path As String, ByVal info As String)
            ' The parent folder is the text before the last "\": "C:\out\a.txt" gives "C:\out". A
            ' path without any "\" makes Substring throw before anything is written.
            CreateDirectory(path.Substring(0, path.LastIndexOf("\")))

            Using fs As New FileStream(path, FileMode.Create)
                ' A StreamWriter with Encoding.UTF8 writes a byte order mark at the start of the
                ' file.
                Dim sw As New StreamWriter(fs, Encoding.UTF8)
                sw.Write(info)
                sw.Flush()
                sw.Close()
                fs.Close()
                sw.Dispose()
                fs.Dispose()
            End Using
        End Sub

        ''' <summary>
        ''' 读取文件
        ''' </summary>
        ''' <param name="path">文件路径</param>
        Public Shared Function FileRead(ByVal path As String) As String
            ' An empty file returns an empty string, because ReadLine gives Nothing and
            ' EndOfStream is already true.
            Dim sb As New StringBuilder()

            Using sr As StreamReader = New StreamReader(path, Encoding.UTF8)
                Dim buff As String = sr.ReadLine
                While (Not String.IsNullOrEmpty(buff) Or Not sr.EndOfStream)
                    sb.Append(buff)
                    buff = sr.ReadToEnd
                End While
                sr.Close()
                sr.Dispose()
            End Using

            Return sb.ToString
        End Function

        ''' <summary>
        ''' 读取文件并返回字节
        ''' </summary>
        ''' <param name="path">文件路径</param>
        Public Shared Function FileReadByte(ByVal path As String) As Byte()
            Dim buff As Byte() = Nothing

            ' FileMode.Open needs an existing file. The whole file is read in one call, and a
            ' length above Integer.MaxValue makes CInt throw OverflowException.
            Using fs As New FileStream(path, FileMode.Open)
                Dim br As New BinaryReader(fs)
                buff = br.ReadBytes(CInt(fs.Length))
                fs.Close()
            End Using

            Return buff
        End Function

        ''' <summary>
        ''' 写入字节文件
        ''' </summary>
        Public Shared Sub FileWrietByte(ByVal path As String, ByVal byData As Byte())
            CreateDirectory(path.Substring(0, path.LastIndexOf("\")))
            Using fs As New FileStream(path, FileMode.Create)
                Dim bw As New BinaryWriter(fs)
                bw.Write(byData)
                bw.Flush()
                bw.Close()
                bw.Dispose()
                fs.Close()
            End Using
        End Sub

        ''' <summary>
        ''' 将字节转为字符串
        ''' </summary>
        Public Shared Function FileReadToString(ByVal buff As Byte()) As String
            ' A byte order mark is not stripped: bytes from a file written by FileWrite decode to
            ' a string starting with U+FEFF.
            Return Encoding.UTF8.GetString(buff)
        End Function

        ''' <summary>
        ''' 将字符串转为字节
        ''' </summary>
        Public Shared Function FileReadToByte(ByVal info As String) As Byte()
            Return Encoding.UTF8.GetBytes(info)
        End Function

        ''' <summary>
        ''' 判断文件类型
        ''' </summary>
        Public Shared Function IsFileType(ByVal path As String, ByVal fileType As String) As Boolean
            Dim buff As Boolean = False
            If Not String.IsNullOrEmpty(path) Then
                ' The type is taken from the first dot of the name after the last "\", including
                ' the dot, and compared case-sensitively. "a.b.txt" gives ".b.txt". A path with no
                ' dot makes Substring throw.
                Dim dot As Integer = path.IndexOf(".", path.LastIndexOf("\") + 1)
                If dot < 0 Then dot = path.IndexOf(".")
                Dim fType As String = path.Substring(dot)
                If fType = fileType Then
                    buff = True
                End If
            End If
            Return buff
        End Function


        ''' <summary>
        ''' 获取文件名
        ''' </summary>
        Public Shared Function GetFileName(ByVal path As String, Optional ByVal isType As Boolean = True) As String
            ' A path ending in "\" returns "". With isType False, the name is cut at its first
            ' dot, so "C:\d\a.b.txt" gives "a". A name with no dot then makes Substring throw.
            If path.Length = path.LastIndexOf("\") + 1 Then
                Return ""
            Else
                Dim fileName As String = path.Substring(path.LastIndexOf("\") + 1)
                If isType = False Then
                    fileName = fileName.Substring(0, fileName.IndexOf("."))
                End If
                Return fileName
            End If

        End Function
        ''' <summary>
        ''' 获取文件类型
        ''' </summary>
        Public Shared Function GetFileType(ByVal path As String) As String
            ' Takes the text from the last dot, dot included, so "a.b.txt" gives ".txt", unlike
            ' IsFileType. A dot in a folder name counts too: "C:\v1.2\file" gives ".2\file". An
            ' empty path gives "".
            If path.Length = path.LastIndexOf(".") + 1 Then
                Return ""
            Else
                Return path.Substring(path.LastIndexOf("."))
            End If
        End Function

        ''' <summary>
        ''' 获取文件版本号
        ''' </summary>
        Public Shared Function GetFileVersionInfo(ByVal path As String) As String
            Dim ver As String = ""
            Try
                ' The version is built from the four file version parts. Any exception, such as a
                ' missing file, yields "".
                Dim vesInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(path)
                ver = String.Format("{0}.{1}.{2}.{3}", vesInfo.FileMajorPart, vesInfo.FileMinorPart, vesInfo.FileBuildPart, vesInfo.FilePrivatePart)
            Catch ex As Exception
                ver = ""
            End Try
            Return ver
        End Function

        ''' <summary>
        ''' 保存文件
        ''' </summary>
        Public Shared Sub FileSave(ByVal path As String, ByVal byData As Byte())
            ' Writes the bytes straight to the FileStream, with the same folder and overwrite
            ' rules as FileWrietByte.
            CreateDirectory(path.Substring(0, path.LastIndexOf("\")))
            Using fs As New FileStream(path, FileMode.Create)
                Dim bw As New BinaryReader(fs)
                fs.Write(byData, 0, byData.Length)
                fs.Close()
            End Using
        End Sub

        ''' <summary>
        ''' 删除文件
        ''' </summary>
        Public Shared Sub FileDelete(ByVal path As String)
            ' A missing path is a no-op rather than an error.
            If IO.File.Exists(path) = True Then
                IO.File.Delete(path)
            End If
        End Sub

        ''' <summary>
        ''' 创建文件夹
        ''' </summary>
        Public Shared Function CreateDirectory(ByVal path As String) As Boolean
            ' Returns True only when the folder was created here. An existing folder returns
            ' False, and every missing level of the path is created.
            Dim f As Boolean = False
            If Not IO.Directory.Exists(path) Then
                IO.Directory.CreateDirectory(path)
                f = True
            End If
            Return f
        End Function
    End Class
End Namespace
