''' <summary>
''' Pairs a name with a fill color; the empty constructor leaves Name Nothing and Fillcolor as
''' Color.Empty.
''' </summary>
Public Class DataClass
    Public Property Name As String
    Public Property Fillcolor As System.Drawing.Color

    Public Sub New()
    End Sub

    Public Sub New(Name As String, Fillcolor As System.Drawing.Color)
        Me.Name = Name
        Me.Fillcolor = Fillcolor
    End Sub

End Class
