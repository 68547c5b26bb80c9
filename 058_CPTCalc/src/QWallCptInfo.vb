' Builds a wall record with separate thickness values and area graphics for two uses, named DE and
' QD. The constructor first asks the database for thickness values and then falls back to the base
' Ply for any value still 0. It then points both graphics and both solids at the base results and
' sorts union graphics.
Imports CadLib
Imports CXSolidClass
Imports GraphicsMathLib
Imports SqlDbOperating

Public Class QWallCptInfo : Inherits WallCptInfo
    Private _AreaGraphicsDE As GraphicsBlock
    Private _AreaGraphicsQD As GraphicsBlock
    Public ReadOnly Property AreaGraphicsDE As GraphicsBlock
        Get
            Return _AreaGraphicsDE
        End Get
    End Property
    Public ReadOnly Property AreaGraphicsQD As GraphicsBlock
        Get
            Return _AreaGraphicsQD
        End Get
    End Property

    Public SolidQD As CptSolid
    Public SolidDE As CptSolid

    Public zPly As Double
    Public zPlyQD As Double
    Sub New(elem As BIMBaseCS.Data.BPObject, type As String)
        MyBase.New(elem, type)
        ' Must run before the fallbacks below, because those fallbacks test for the 0 that GetPly
        ' leaves when it finds nothing.
        GetPly()
        ' A stored value of exactly 0 counts as missing. For example, with Ply 200 and no matching
        ' row, both zPlyQD and zPly become 200.
        zPlyQD = If(zPlyQD = 0, Ply, zPlyQD)
        zPly = If(zPly = 0, Ply, zPly)
        _AreaGraphicsDE = _areaGraphics
        SolidDE = Solid
        _AreaGraphicsQD = _areaGraphics
        SolidQD = Solid
        ' Segments are sorted only when the graphic is a UnionBlock; other GraphicsBlock types are
        ' used as they are.
        If TypeOf _AreaGraphicsDE Is UnionBlock Then
            DirectCast(_AreaGraphicsDE, UnionBlock).SortSegment()
        End If
        If TypeOf _AreaGraphicsQD Is UnionBlock Then
            DirectCast(_AreaGraphicsQD, UnionBlock).SortSegment()
        End If


    End Sub

    Sub GetPly()
        ' The stored procedure takes one positional parameter. It is the concatenation of Name,
        ' _FCMS and Ply, for example "A" & "B" & 200 gives "AB200".
        Dim sql As String = "Exec Interface_QueryQWallPly ?"
        Dim ds As DataSet = Nothing
        Dim parm = Name & _FCMS & Ply
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(parm)
        Dim bl = g_db.QueryInterfacePara(sql, ds, "Interface_QueryQWallPly")
        ' If the query fails or returns no rows, the method returns early and both thickness
        ' fields keep 0, so the constructor falls back to Ply.
        If Not bl Then
            Return
        End If
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return
        End If
        ' Only the first row is read; its CZS column feeds the QD thickness and its BZS column
        ' feeds the other thickness.
        zPlyQD = CDbl(ds.Tables(0).Rows(0).Item("CZS"))
        zPly = CDbl(ds.Tables(0).Rows(0).Item("BZS"))

    End Sub
End Class
