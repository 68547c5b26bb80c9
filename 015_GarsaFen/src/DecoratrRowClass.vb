''' <summary>
''' Holds one row: an integer Id plus four text fields, with the heights kept as unparsed strings;
''' the empty constructor leaves each string empty, while the other assigns all five as passed.
''' </summary>
Public Class DecoratrRowClass
    Public Property Id As Integer
    Public Property TypeValue As String = ""
    Public Property UpHeight As String = ""
    Public Property DownHeight As String = ""
    Public Property Remark As String = ""
    Public Sub New()
    End Sub
    Public Sub New(Id As Integer, TypeValue As String, UpHeight As String, DownHeight As String, Remark As String)
        Me.Id = Id
        Me.TypeValue = TypeValue
        Me.UpHeight = UpHeight
        Me.DownHeight = DownHeight
        Me.Remark = Remark
    End Sub
End Class
