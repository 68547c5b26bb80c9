' Draws an arc entity onto a CadCore canvas, either on its own or placed by a block insert, and
' can also return it as a GraphicsBlock. Each path resolves fid from fnos by layer name and sets
' the pen through SetSrcGraphPen. Insert paths place the centre through RoatScalPt about the
' block's base point and accept only equal axis scales. They then adjust the start and end angles
' for mirroring and for the insert's rotation.
Imports CadLib
Imports Func
Public Class DXFArc
    Inherits DXFEntity
    Public x1 As Double
    Public y1 As Double
    ''' <summary>
    ''' The plain draw passes StartAngle and EndAngle to AddArc unchanged, in that order.
    ''' </summary>
    Public Radius As Double
    Public StartAngle As Double
    Public EndAngle As Double
    Sub New()

    End Sub
    ''' <summary>
    ''' Draws the arc outside any block; unlike the circle, no zls factor and no minimum radius
    ''' apply.
    ''' </summary>
    Public Overrides Sub draw(ByVal cad As CadCore, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        Dim pt As New CadLib.PointDouble(x1 * Scaling + dx, y1 * Scaling + dy)
        Dim fid As Integer
        If fnos.Contains(Me.layerName) Then
            fid = fnos(Me.layerName)
        Else
            Exit Sub
        End If
        Dim pentype As Integer = 1 '画笔设置，线型
        '设置画笔
        If SetSrcGraphPen(cad, fid, Me.R, Me.G, Me.B, Me.objWidth, pentype) = False Then
            Exit Sub
        End If
        Dim geos As New CadLib.GraphyRec
        cadfid += 1
        geos.fid = cadfid
        geos.status = &H0
        GraphyClass.AddArc(fid, geos, cad, pt, Me.Radius * Scaling, StartAngle, EndAngle, pentype)

    End Sub
    Public Overrides Sub draw(ByVal cad As CadCore, ByVal insert As DXFInsert, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        If insert Is Nothing Then Exit Sub
        If BlocksCol.Contains(insert.BlockName) = False Then Exit Sub


        Dim pt As New CadLib.PointDouble(x1, y1)
        RoatScalPt(pt, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New CadLib.PointDouble(CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y))
        pt.X = (pt.X - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x + insert.x * insert.zls) * Scaling + dx
        pt.Y = (pt.Y - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy

        ' Equal axis scales (within 0.001) let the radius use |xScaline| alone; for example, 3 and
        ' -3 pass.
        If Math.Abs(Math.Abs(insert.xScaline) - Math.Abs(insert.yScaline)) > 0.001 Then Exit Sub '圆弧只画长宽缩放尺度相同的情况
        Dim arcRadius = Me.Radius * Math.Abs(insert.xScaline)
        ' The minimum of 1 applies before Scaling, so the drawn radius is never below Scaling.
        If arcRadius < 1 Then arcRadius = 1

        Dim StartAngle As Double
        Dim EndAngle As Double

        ' A mirror reverses the sweep, so the angles are reflected and swapped; the local EndAngle
        ' is what reaches AddArc in the start slot. For an arc from 30 to 90: y mirrored gives -90
        ' to -30, x mirrored gives 90 to 150, both mirrored (a half turn) gives 210 to 270 with
        ' the order kept, and otherwise it stays 30 to 90.
        If insert.xScaline > 0 And insert.yScaline < 0 Then
            EndAngle = -Me.EndAngle
            StartAngle = -Me.StartAngle
        ElseIf insert.xScaline < 0 And insert.yScaline > 0 Then
            EndAngle = 180 - Me.EndAngle
            StartAngle = 180 - Me.StartAngle
        ElseIf insert.xScaline < 0 And insert.yScaline < 0 Then
            EndAngle = Me.StartAngle + 180
            StartAngle = Me.EndAngle + 180
        Else
            EndAngle = Me.StartAngle
            StartAngle = Me.EndAngle
        End If
        ' The insert's rotation is added to both angles; a 45 degree insert turns 30 to 90 into 75
        ' to 135.
        EndAngle += insert.Angle
        StartAngle += insert.Angle

        Dim fid As Integer
        If fnos.Contains(insert.layerName) Then
            fid = fnos(insert.layerName)
        Else
            Exit Sub
        End If
        Dim pentype As Integer = 1 '画笔设置，线型
        '设置画笔
        If SetSrcGraphPen(cad, fid, Me.R, Me.G, Me.B, Me.objWidth, pentype) = False Then
            Exit Sub
        End If
        Dim geos As New CadLib.GraphyRec
        cadfid += 1
        geos.fid = cadfid
        geos.status = CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).id
        GraphyClass.AddArc(fid, geos, cad, pt, arcRadius * Scaling, EndAngle, StartAngle, pentype)
    End Sub
    ''' <summary>
    ''' Follows the insert draw's placement and angle rules, but with no minimum radius.
    ''' ConstructGraphy runs before the layer and pen checks, and any failed check returns Nothing.
    ''' </summary>
    Public Overrides Function GetdrawObj(cad As CadCore, insert As DXFInsert, ByVal dx As Double, ByVal dy As Double, scaling As Double) As CadLib.GraphicsBlock
        If insert Is Nothing Then Return Nothing
        If BlocksCol.Contains(insert.BlockName) = False Then Return Nothing


        Dim pt As New CadLib.PointDouble(x1, y1)
        RoatScalPt(pt, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New CadLib.PointDouble(CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x, CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y))
        pt.X = (pt.X - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).x + insert.x * insert.zls) * scaling + dx
        pt.Y = (pt.Y - CType(DxfInto.BlocksCol(insert.BlockName), BlockClass).y + insert.y) * scaling + dy

        If Math.Abs(Math.Abs(insert.xScaline) - Math.Abs(insert.yScaline)) > 0.001 Then Return Nothing '圆弧只画长宽缩放尺度相同的情况
        Dim arcRadius = Me.Radius * Math.Abs(insert.xScaline)

        Dim StartAngle As Double
        Dim EndAngle As Double

        If insert.xScaline > 0 And insert.yScaline < 0 Then
            EndAngle = -Me.EndAngle
            StartAngle = -Me.StartAngle
        ElseIf insert.xScaline < 0 And insert.yScaline > 0 Then
            EndAngle = 180 - Me.EndAngle
            StartAngle = 180 - Me.StartAngle
        ElseIf insert.xScaline < 0 And insert.yScaline < 0 Then
            EndAngle = Me.StartAngle + 180
            StartAngle = Me.EndAngle + 180
        Else
            EndAngle = Me.StartAngle
            StartAngle = Me.EndAngle
        End If
        EndAngle += insert.Angle
        StartAngle += insert.Angle

        Dim geo = Func.LayerObjectClass.ConstructGraphy(pt, (arcRadius * scaling), EndAngle, StartAngle)
        If geo Is Nothing Then Return Nothing
        Dim fid As Integer
        If fnos.Contains(insert.layerName) Then
            fid = fnos(insert.layerName)
        Else
            Return Nothing
        End If
        Dim pentype As Integer = 1 '画笔设置，线型
        '设置画笔
        If SetSrcGraphPen(cad, fid, Me.R, Me.G, Me.B, Me.objWidth, pentype) = False Then
            Return Nothing
        End If


        geo.ObjCode = fid
        geo.PenCode = pentype
        Return geo

    End Function
End Class
