' The record of one recognised airport pavement slab (道面) that 069 CADIntoLibIxreVik's pavement conversion hands on
' (ComPavementClass.PavementChangeMain gives them, PavementChange draws them), written from those callers: the slab's
' outline, the floor type's name and thickness, the spot heights found on its corners and, once drawn, the floor's id.
Imports CadLib

Namespace Global.RebarChange
    Public Class PavementDataClass
        ''' <summary>The closed outline of the slab (a UnionBlock of its lines and arcs), in drawing millimetres.</summary>
        Public Obj As GraphicsBlock
        ''' <summary>The name of the floor type to draw the slab with.</summary>
        Public FloorName As String
        ''' <summary>The thickness of the floor type in millimetres, as text.</summary>
        Public Ply As String
        ''' <summary>The corners of the outline and the spot height found at each; Nothing where none was found.</summary>
        Public PointHeightDic As New Dictionary(Of PointDouble, PointHeightData)
        ''' <summary>The id of the floor drawn from the record; 0 until one is drawn.</summary>
        Public Id As Integer

        ''' <summary>A spot height of the drawing: its text holds the height in metres.</summary>
        Public Class PointHeightData
            Public TextObj As TextObjectBlock
        End Class
    End Class
End Namespace
