''' <summary>
''' The names of the properties that the installation project writes on a classified component. Absent from the
''' first commit; written from its one caller (MateClassification), with the names the rest of the program gives
''' these properties (049 CalculationParametersModel: 专业, 构件分类; the project tables: 构件类型).
''' </summary>
Friend NotInheritable Class ProjectHeler
    ''' <summary>The component class, as the element's parameter: set once the element is classified.</summary>
    Friend Const ClassName As String = "构件分类"
    ''' <summary>The component type that the classification gave.</summary>
    Friend Const TypeName As String = "构件类型"
    ''' <summary>The discipline (专业) that the classification gave.</summary>
    Friend Const ProfessionName As String = "专业"
End Class
