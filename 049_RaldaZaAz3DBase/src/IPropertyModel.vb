Public Interface IPropertyModel
    ''' <summary>
    ''' 构件类型属性集合
    ''' </summary>
    Property CptTypePropertyDic As Dictionary(Of String, String)

    ''' <summary>
    ''' 构件实例属性集合
    ''' </summary>
    Property CptInstancePropertyDic As Dictionary(Of String, String)

    ''' <summary>
    ''' 属性值 Hash值
    ''' </summary>
    ReadOnly Property PropertyHashId As Integer

    ''' <summary>
    ''' Looks up a property value by key; how the two dictionaries combine is up to the implementer.
    ''' </summary>
    Function GetValue(key As String) As String
End Interface
