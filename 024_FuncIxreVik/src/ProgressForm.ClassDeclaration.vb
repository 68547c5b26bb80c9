''' <summary>
''' Declares the ProgressForm class that ProgressFormClass creates, fills and shows; this
''' declaration adds no members.
''' </summary>
Public Class ProgressForm
End Class
