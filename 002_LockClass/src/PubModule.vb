''' <summary>
''' Holds a product name shared program-wide, initialized to an empty string.
''' </summary>
Public Module PubModule
	Public ProductName As String = ""

End Module
