''' <summary>
''' Declares six members with explicit values one to six, so zero, an unset variable's default,
''' matches no member.
''' </summary>
Public Enum InstallationParameterType
    安装高度 = 1
    起点高度 = 2
    终点高度 = 3
    安装标高 = 4
    起点标高 = 5
    终点标高 = 6
End Enum
