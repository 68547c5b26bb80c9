' Written for the build from its caller (FloorTilesDeleteClass: New DeleTileClass(checked, tile type, count), _SelectB,
' _FloorTileStyle): one row of the tile types to delete, as FloorTIleDel lists them.
Imports System.ComponentModel

Public Class DeleTileClass
    Public _SelectB As Boolean
    Public _FloorTileStyle As String
    Public _Count As String

    Public Sub New(selectB As Boolean, floorTileStyle As String, count As String)
        _SelectB = selectB
        _FloorTileStyle = floorTileStyle
        _Count = count
    End Sub

    <DisplayName("删除")>
    Public Property SelectB As Boolean
        Get
            Return _SelectB
        End Get
        Set(value As Boolean)
            _SelectB = value
        End Set
    End Property

    <DisplayName("地砖类型"), [ReadOnly](True)>
    Public Property FloorTileStyle As String
        Get
            Return _FloorTileStyle
        End Get
        Set(value As String)
            _FloorTileStyle = value
        End Set
    End Property

    <DisplayName("数量"), [ReadOnly](True)>
    Public Property Count As String
        Get
            Return _Count
        End Get
        Set(value As String)
            _Count = value
        End Set
    End Property
End Class
