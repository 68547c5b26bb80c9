' Hands one KindProjectBase to event handlers; the constructor throws a general Exception on
' Nothing, so KindProject is never null.
Imports RaldaZa.AzCommon3D.AzData

Public Class RefreshPhysicalQuantityEventArgs
    Inherits EventArgs
    Private ReadOnly _kindProject As AzData.KindProjectBase

    Public ReadOnly Property KindProject As KindProjectBase
        Get
            Return _kindProject
        End Get
    End Property

    Public Sub New(kindProject As AzData.KindProjectBase)
        If kindProject Is Nothing Then Throw New Exception($"构造函数参数""{NameOf(kindProject)}""不能为Nothing(C#为null)!")
        _kindProject = kindProject
    End Sub
End Class
