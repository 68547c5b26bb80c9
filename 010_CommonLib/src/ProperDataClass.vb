''' <summary>
''' Plain holder pairing a property name with calculation text and a value.
''' </summary>
Public Class ProperDataClass
    Public ProperName As String = ""
    Public Calc As String = ""

    Public Value As String = ""

End Class
