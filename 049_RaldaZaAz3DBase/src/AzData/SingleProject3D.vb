' Gives 3D code its single-project type, passing the id and project document unchanged to the
' shared base.
Namespace AzData
Public Class SingleProject3D
    Inherits RaldaZa.AzCommon3D.AzData.SingleProject

    Sub New(id As UShort, ByRef projectDoc As RaldaZa.AzCommon3D.AzData.ProjectDocument)
        MyBase.New(id, projectDoc)
    End Sub


End Class
End Namespace
