''' <summary>
''' Declares a class that has no fields or members at all.
''' </summary>
Public Class TCH_COLUMN

End Class
