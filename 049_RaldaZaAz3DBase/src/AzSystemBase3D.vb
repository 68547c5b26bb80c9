' Provides a three-dimensional variant of AzSystemBase whose constructor forwards its arguments to
' the base, with the id defaulting to 0.
Imports RaldaZa.AzBase3D.BaseData

''' <summary>
''' 系统 三维外设的考虑
''' </summary>
Public Class AzSystemBase3D
    Inherits AzSystemBase

    Public Sub New(ByVal systemManager As AzSystemManager, ByVal systemName As String, Optional ByVal id As Integer = 0)
        MyBase.New(systemManager, systemName, id)
    End Sub
End Class
