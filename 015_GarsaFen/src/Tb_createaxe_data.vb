''' <summary>
''' Carries data only, with no methods: 24 public String fields in six groups (Up, Down, Left,
''' right, yx, js), each group with the suffixes J, Ks, S and E. Every field starts initialised
''' rather than Nothing.
''' </summary>
Public Class Tb_createaxe_data
    Public UpJ As String = ""
    Public UpKs As String = ""
    Public UpS As String = ""
    Public UpE As String = ""
    Public DownJ As String = ""
    Public DownKs As String = ""
    Public DownS As String = ""
    Public DownE As String = ""
    Public LeftJ As String = ""
    Public LeftKs As String = ""
    Public LeftS As String = ""
    Public LeftE As String = ""
    Public rightJ As String = ""
    Public rightKs As String = ""
    Public rightS As String = ""
    Public rightE As String = ""
    Public yxJ As String = ""
    Public yxKs As String = ""
    Public yxS As String = ""
    Public yxE As String = ""
    Public jsJ As String = ""
    Public jsKs As String = ""
    Public jsS As String = ""
    Public jsE As String = ""
End Class
