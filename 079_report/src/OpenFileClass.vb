' Registers a file-type key under HKEY_CLASSES_ROOT to point at a program key, then launches files
' with that program's open command. Call init first, because both other methods build their
' registry paths from the two names it stores.
Imports Microsoft.Win32

Public Class OpenFileClass
    Dim fileKeyName As String
    Dim skeyname As String

    Const userRoot As String = "HKEY_CLASSES_ROOT"
    Public Sub init(ByVal flieKeyName As String, ByVal skeyname As String)
        Me.fileKeyName = flieKeyName

        Me.skeyname = skeyname
    End Sub

    Public Function SetFileAndStart() As Boolean

        Dim b As Object = Nothing
        Dim c As String = Nothing
        ' GetValue returns Nothing when the command key or its value is absent, which is read here as
        ' the application not being installed.
        Dim d1 = Registry.GetValue(userRoot & "\" & skeyname & "\Shell\Open\Command", c, b)
        If d1 Is Nothing Then
            MsgBox("未安装此软件")
            Return False
        End If
        ' This writes the program key name as the file key's default value, so it needs write
        ' access to HKEY_CLASSES_ROOT.
        Registry.SetValue(userRoot & "\" & fileKeyName, "", skeyname)
        Return True
    End Function
    Public Sub OpenFilePath(ByVal filePath As String)
        Dim b As Object = Nothing
        Dim c As String = Nothing
        Dim d1 = Registry.GetValue(userRoot & "\" & skeyname & "\Shell\Open\Command", c, b)
        '记得返回值要转换为字符串
        If d1 Is Nothing Then
            MsgBox("未安装此软件")
            Exit Sub
        End If
        Registry.SetValue(userRoot & "\" & fileKeyName, "", skeyname)
        '获取Access的安装路径

        Dim program = CStr(d1).Replace("%1", Replace(filePath, """", ""))

        Shell(program, AppWinStyle.MaximizedFocus)
    End Sub


End Class
