''' <summary>
''' Groups three DataClass sets, each created empty, with an integer graphics id.
''' </summary>
Public Class ProperDataClass
    Public InsPro As DataClass = New DataClass
    Public PubPro As DataClass = New DataClass

    Public Graphy As DataClass = New DataClass

    Public GraphyID As Integer
End Class
