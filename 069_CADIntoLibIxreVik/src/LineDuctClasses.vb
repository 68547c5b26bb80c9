' Plain field-only records that pair CAD geometry with Revit element data: a straight segment, an
' arc, and a duct carrying layer, size, offset, Revit system and type ids, and two side polylines.
Imports CadLib
Imports Autodesk.Revit.DB
''' <summary>
''' 管道直线
''' </summary>
Public Class DuctLineShape
Public id As Integer
Public pt1 As PointDouble
Public pt2 As PointDouble
Public Angle As Double
Public lineObj As PolyLineBlock
End Class
''' <summary>
''' 管道弧度
''' </summary>
Public Class DuctArcShape
Public id As Integer
Public OriginPt As PointDouble
Public Radius As Double
Public StartAngle As Double
Public EndAngle As Double
Public arcObj As ArcBlock
End Class

''' <summary>
''' 管道
''' </summary>
Public Class DuctLineClass
Public Id As Integer
Public LayerName As String
Public LayerColor As Autodesk.Revit.DB.Color
Public Height As Double
Public Width As Double
Public Offset As Double
Public DuctLine As GraphicsBlock
Public SystemType As ElementId
Public DuctType As ElementId
''' <summary>
''' Starts False on every new instance unless a caller assigns it.
''' </summary>
Public IsLengthen As Boolean = False
Public LeftLine As PolyLineBlock
Public RightLine As PolyLineBlock
End Class
