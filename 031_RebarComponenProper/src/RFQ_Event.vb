''' <summary>
''' An unset variable holds NewStyle, not None, because NewStyle is 0 and None is 7.
''' </summary>
Public Enum RFQ_Event
    NewStyle '新建钢筋样式
    CopyStyle '复制钢筋样式
    DeleteStyle '删除钢筋样式
    RenameStyle '重命名钢筋样式
    Arrangement '布置钢筋
    Refresh '刷新
    Load
    None
End Enum
