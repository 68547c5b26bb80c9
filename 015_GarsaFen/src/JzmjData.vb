' Plain data holders for rule handling: one rule's layer key, component names, text parameters and
' judgement string; name/value pairs; five per-category strings; and XML-described properties. The
' only logic is HJDLXDataclass's all-empty test over its five fields.
Imports System.Data.SqlClient
Public Class HjdDataClass
    '规则中使用
    Public zjk As String '装饰层的名称+位置
    Public jg1 As String '规则里的结构构件1
    Public jg2 As String '规则里的结构构件2
    Public jk1 As String '竖向间接构件
    Public jk2 As String '或者水平间接构件
    Public jk3 As String
    '所有构件（结构、间接）的文字参数
    Public txg As String
    Public pd As String '判断是上尖背高低差   x,y,z 表示结构或间接构件
    ''' <summary>
    ''' Every argument after zjk is optional and defaults to Nothing, so callers can name only the
    ''' components a rule uses. The parameterless constructor leaves all eight fields Nothing.
    ''' </summary>
    Public Sub New(ByVal zjk As String, Optional ByVal jg1 As String = Nothing, Optional ByVal jg2 As String = Nothing, Optional ByVal jk1 As String = Nothing, Optional ByVal jk2 As String = Nothing, Optional ByVal jk3 As String = Nothing, Optional ByVal txg As String = Nothing, Optional ByVal pd As String = Nothing)
        Me.zjk = zjk
        Me.jg1 = jg1
        Me.jg2 = jg2
        Me.jk1 = jk1
        Me.jk2 = jk2
        Me.jk3 = jk3
        Me.txg = txg
        Me.pd = pd
    End Sub
    Public Sub New()

    End Sub
End Class

Public Class HjdTsClass
    Public name As String
    Public val As String
    Public Sub New(ByVal name As String, ByVal val As String)
        Me.name = name
        Me.val = val
    End Sub
End Class

Public Class HJDLXDataclass
    Public Jclhjd As String
    Public Qhjd As String
    Public Lhjd As String
    Public Fbhjd As String
    Public Dbhjd As String
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Returns True only when all five fields equal "". VB's = treats a Nothing string as equal to
    ''' "", so a newly constructed instance with no fields set returns True.
    ''' </summary>
    Function Getisnull() As Boolean
        Dim isnull As Boolean = False
        If Me.Jclhjd = "" AndAlso Me.Qhjd = "" AndAlso Me.Lhjd = "" AndAlso Me.Fbhjd = "" AndAlso Me.Dbhjd = "" Then
            isnull = True
        End If
        Return isnull
    End Function

End Class
Public Class XmlData
    Public name As String
    Public ReadOnlyStr As String
    Public listStr As String
    Public value As String = "" '属性默认值
    Public Sub New()

    End Sub
End Class
