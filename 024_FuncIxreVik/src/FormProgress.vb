''' <summary>
''' Declares the FormProgress class; this declaration adds no members.
''' </summary>
Public Class FormProgress
End Class
