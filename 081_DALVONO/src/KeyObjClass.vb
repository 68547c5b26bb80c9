''' <summary>
''' Pairs an integer pid with a collection that starts out empty.
''' </summary>
Public Class KeyObjClass
    Public pid As Integer
    Public idcol As Collection

    Public Sub New()
        idcol = New Collection()
    End Sub
End Class
