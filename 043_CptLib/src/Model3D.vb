Public Structure CheckContent
    ' 3d识别内容结构
    Dim id As String ' 结果序号
    Dim name As String ' 表达式
    ''' <summary>
    ''' Untyped, so it holds Object.
    ''' </summary>
    Dim obj
End Structure

Public Structure Dedections
    ' 构件之间的关系
    Dim name As String ' 计算项
    ''' <summary>
    ''' Copying this structure still shares the same Collection.
    ''' </summary>
    Dim colClassname As Collection ' 与之有关联的构件代码 构件代码为key
End Structure
