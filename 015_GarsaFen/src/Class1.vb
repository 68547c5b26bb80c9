' Turns Revit walls into WallData records built on the CxSolid geometry types, then offers helpers
' for column placement. A signed wall angle is measured from the X axis, rectangular column root
' sizes come from rule values or the wall width, and two walls are ordered by width. GetOrderWall
' compares the wallWidth that RvtWallTranCxWall stores in millimetres.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CXSolidClass
Imports RevitTranCxSolid
Imports RevitGeometryLib
Imports GraphicsMathLib

Public Class Class1


    ''' <summary>
    ''' The angle comes from GetTowVectorAngle between the X axis and Orientation, and is negated
    ''' when Orientation points to negative Y. That makes the result signed by side.
    ''' </summary>
    Public Shared Function GetAngle(ByVal wallLocal As CxCurve, ByVal Orientation As CxXYZ, ByVal IntersectP As CxXYZ) As Double
        Dim angle As Double
        Dim cxX As New CxXYZ(1, 0, 0)
        If TypeOf wallLocal Is CxLine Then
            angle = cxX.GetTowVectorAngle(Orientation)
            If Orientation.Y < 0 Then
                angle = -angle
            End If
        ElseIf TypeOf wallLocal Is CxArc Then
            Dim wallArc As CxArc = wallLocal
            Dim ptInt As CxXYZ = IntersectP - wallArc.Orig
            angle = cxX.GetTowVectorAngle(Orientation)
            If Orientation.Y < 0 Then
                angle = -angle
            End If
        End If
        Return angle
    End Function

    '更新矩形柱的根部宽、根部高
    Public Shared Sub GetLengthAndWidth(ByVal rule As ColumnRuleData, ByVal width As Double, ByRef b As Double, ByRef h As Double)
        ' A rule value of -1 means no fixed size, so that side takes the passed wall width. For
        ' example, B = -1 with width 200 gives b = 200, while H = 400 keeps h = 400.
        If rule.B = -1 Then
            b = width
        Else
            b = rule.B
        End If
        If rule.H = -1 Then
            h = width
        Else
            h = rule.H
        End If

    End Sub
End Class

Public Class WallData
    Public wallCurve As CxCurve
    ''' <summary>
    ''' RvtWallTranCxWall fills this in millimetres.
    ''' </summary>
    Public wallWidth As Double = 0.0
    Public id As String = ""
    Public Orientation As CxXYZ

    Public name As String

    Public Sub New()

    End Sub

    Public Sub New(ByVal wallCurve As CxCurve, ByVal wallWidth As Double, ByVal Orientation As CxXYZ, ByVal id As String, ByVal name As String)
        Me.wallCurve = wallCurve
        Me.wallWidth = wallWidth
        Me.Orientation = Orientation
        Me.id = id
        Me.name = name
    End Sub

End Class

Public Class Class2


    Public Shared Function RvtWallTranCxWall(ByVal w As Wall) As WallData
        Dim cc As Curve = GeometryGraphy.GetLocationCurve(w)
        Dim wallCurve As CxCurve = TransformCxAndRvt.RvtCurveToCxCurve(cc)
        Dim Orientation As New CxXYZ(w.Orientation.X, w.Orientation.Y, w.Orientation.Z)
        ' Revit gives wall width in feet, and multiplying by 304.8 turns it into millimetres. For
        ' example, 0.5 ft becomes 152.4.
        Dim wallData As New WallData(wallCurve, w.Width * 304.8, Orientation, w.Id.ToString, w.Name)
        Return wallData

    End Function


    Public Shared Sub GetOrderWall(ByVal rule As ColumnRuleData, ByVal wall_1 As WallData, ByVal wall_2 As WallData, ByRef rfwall_1 As WallData,
                                  ByRef rfwall_2 As WallData)
        Dim minWidth As Double = rule.WallWidthMin
        Dim maxWidth As Double = rule.WallWidthMax
        ' The walls swap only when wall_2 is strictly wider, bCheck is set, and its width lies in
        ' (WallWidthMin, WallWidthMax]. With min 100, max 300 and widths 200 and 250, wall_2 comes
        ' first. If wall_2 is 350, the input order is kept.
        If Not wall_1.wallWidth.Equals(wall_2.wallWidth) Then
            If wall_2.wallWidth > wall_1.wallWidth Then
                If rule.bCheck AndAlso (wall_2.wallWidth > minWidth AndAlso wall_2.wallWidth <= maxWidth) Then
                    rfwall_1 = wall_2
                    rfwall_2 = wall_1
                Else
                    rfwall_1 = wall_1
                    rfwall_2 = wall_2
                End If
            Else
                rfwall_1 = wall_1
                rfwall_2 = wall_2
            End If
        Else
            rfwall_1 = wall_1
            rfwall_2 = wall_2
        End If
    End Sub

End Class
