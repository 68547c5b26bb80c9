''' <summary>
''' A BaseComponet subclass that adds no members of its own.
''' </summary>
Public Class VolumeClass
    Inherits BaseComponet
End Class
