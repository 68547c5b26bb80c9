''' <summary>
''' Contract exposing category, family and symbol names, a method taking a PropertyData list, and a
''' function returning a transformation string.
''' </summary>
Public Interface IFamilyParameterData
    Property FamilyCategoryName As String
    Property FamilyName As String
    Property FamilySymbolName As String
    Sub AddData(list As List(Of PropertyData))
    Function TransformationString() As String
End Interface
