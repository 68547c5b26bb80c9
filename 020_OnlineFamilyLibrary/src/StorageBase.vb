''' <summary>
''' 族文件(.rfa, 复合文档)中一部分的基类: 记下它所属的文件名。
''' </summary>
Public MustInherit Class StorageBase

    Sub New(fileName As String)
        Me.FileName = fileName
    End Sub

    Property FileName As String
End Class
