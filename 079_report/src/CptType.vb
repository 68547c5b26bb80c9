''' <summary>
''' Groups a component's count item text with its class and type.
''' </summary>
Public Structure CptType
    Dim countitem As String
    Dim cptclass As String
    Dim type As String
End Structure
