' Registers a file extension under HKEY_CLASSES_ROOT so it points at an installed program's
' identifier, and can open a file with that program's registered open command. init must run
' first, because both other methods build their registry paths from the two names it stores. Each
' method stops with a message box when the program's Shell\Open\Command key is absent.
Imports Microsoft.Win32
Imports Microsoft.VisualBasic

''' <summary>
'''用于配置关联和打开文件路径
''' </summary>
Public Class OpenFileClass
    Dim fileKeyName As String     ''带后缀的名字，比如关联dwg
    Dim skeyname As String   ''不带后缀的名字，比如关联AutoCAD.dwg
    Private Const userRoot As String = "HKEY_CLASSES_ROOT"
    Public Sub New()

    End Sub
    Public Sub init(ByVal flieKeyName As String, ByVal skeyname As String)
        fileKeyName = flieKeyName
        Me.skeyname = skeyname
    End Sub
    Public Function SetFileAndStart() As Boolean
        Dim equipName As Object = New Object()
        Dim defaultvalue As String = Nothing
        ' Passing Nothing as the value name reads the key's unnamed default value, and Nothing
        ' comes back only when the key itself does not exist.
        Dim key As Object = Registry.GetValue(userRoot + "\" + skeyname + "\Shell\Open\Command", defaultvalue, equipName)
        If key Is Nothing Then
            MsgBox("未安装此软件", MsgBoxStyle.OkOnly, "提示")
            Return False
        End If
        Registry.SetValue(userRoot + "\" + fileKeyName, "", skeyname)
        Return True
    End Function

    Public Sub OpenFilePath(ByVal filePath As String)
        Dim equipName As Object = New Object()
        Dim defaultvalue As String = Nothing
        Dim key As Object = Registry.GetValue(userRoot + "\" + skeyname + "\Shell\Open\Command", defaultvalue, equipName)
        If key Is Nothing Then
            MsgBox("未安装此软件", MsgBoxStyle.OkOnly, "提示")
            Return
        End If
        Registry.SetValue(userRoot + "\" + fileKeyName, "", skeyname)
        ' Substitutes the path for the %1 placeholder: prog.exe "%1" with C:\a.dwg becomes
        ' prog.exe "C:\a.dwg".
        Dim stringkey As String = CStr(key).Replace("%1", filePath)
        Shell(stringkey, AppWinStyle.MaximizedFocus)
    End Sub
End Class
