''' <summary>
''' Wall record that adds no members of its own; construction goes straight to WallCptInfo.
''' </summary>
Public Class JBQCptInfo : Inherits WallCptInfo
    Sub New(elem As BIMBaseCS.Data.BPObject, type As String)
        MyBase.New(elem, type)
    End Sub
End Class
