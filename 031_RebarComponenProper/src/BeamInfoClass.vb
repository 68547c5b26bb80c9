''' <summary>
''' Pairs a Collection, created empty, with an ArrayList that stays Nothing until assigned.
''' </summary>
Public Class BeamInfoClass
    Public reobj As Collection = New Collection()

    Public FKDatacol As ArrayList = Nothing
End Class
