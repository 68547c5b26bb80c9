' Models a railing path as straight and arc segments that hand back their end points through one
' overridable method, so callers can walk mixed segments without checking their type.
Imports GraphicsMathLib
Imports CadLib

Public Class RailingCurveClass
    Public CurveShape As New List(Of RailingCurveShape)
    Public LineShape As New List(Of RailingLineShape)
    Public ArcShape As New List(Of RailingArcShape)
    Public pointDic As New Dictionary(Of Integer, PointDouble())
End Class

Public MustInherit Class RailingCurveShape
    ''' <summary>
    ''' The base method does nothing, so the caller's ByRef arguments keep their prior values.
    ''' </summary>
    Public Overridable Sub GetBegEndPoint(ByRef BegPT As PointDouble, ByRef EndPT As PointDouble)

    End Sub

    ''' <summary>
    ''' Only arcs override this, so a line segment leaves both angles untouched and its own Angle
    ''' field is never returned here.
    ''' </summary>
    Public Overridable Sub GetBegEndAngle(ByRef BegAng As Double, ByRef EndAng As Double)

    End Sub
End Class

Public NotInheritable Class RailingLineShape
    Inherits RailingCurveShape
    Public id As Integer
    Public pt1 As PointDouble
    Public pt2 As PointDouble
    Public Angle As Double
    Public lineObj As PolyLineBlock
    Public Overrides Sub GetBegEndPoint(ByRef BegPT As PointDouble, ByRef EndPT As PointDouble)
        BegPT = pt1
        EndPT = pt2
    End Sub
End Class

Public NotInheritable Class RailingArcShape
    Inherits RailingCurveShape
    Public id As Integer
    Public pt1 As PointDouble
    Public pt2 As PointDouble
    Public OriginPt As PointDouble
    Public Radius As Double
    Public StartAngle As Double
    Public EndAngle As Double
    Public arcObj As ArcBlock
    ''' <summary>
    ''' Returns pt1 and pt2 as stored; nothing here ties them to OriginPt, Radius or the angles.
    ''' </summary>
    Public Overrides Sub GetBegEndPoint(ByRef BegPT As PointDouble, ByRef EndPT As PointDouble)

        BegPT = pt1
        EndPT = pt2
    End Sub
    Public Overrides Sub GetBegEndAngle(ByRef BegAng As Double, ByRef EndAng As Double)
        BegAng = StartAngle
        EndAng = EndAngle
    End Sub
End Class
