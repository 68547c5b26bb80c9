' A line-based component with nothing beyond its base constructor.
Imports BIMBaseCS.Data

Public Class QQCptInfo
    Inherits LineBaoWenDecorateCptInfo
    Public Sub New(ByVal elem As BPObject, type As String)
        MyBase.New(elem, type)
    End Sub
End Class
